Imports Microsoft.VisualBasic

''' <summary>
''' Request contract for outgoing letters, with root element letterOutRequestInfo. It carries ticket
''' and event data, recipient address lines, signatory details and stored-document data, each mapped
''' to an XML element by its attribute.
''' </summary>
<System.Xml.Serialization.XmlRoot("letterOutRequestInfo")> _
Public Class letterOutRequestInfo

#Region "Attributes"

    'these attributes are used to store request
    Private _intTicketID As Integer
    Private _intAttendantId As Integer
    ''' <summary>
    ''' Declared DateTime but exposed through a Date property. In VB both names denote the same
    ''' type, so no conversion takes place.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    Private _intStageId As Integer
    Private _ntxtEventNotes As String
    ''' <summary>
    ''' The spelling "Correspodence" is also in the XmlElement name, so clients must send that
    ''' spelling. Changing the attribute would stop existing requests from filling this property.
    ''' </summary>
    Private _ntxtTicketCorrespodenceTextForMerge As String
    ''' <summary>
    ''' Recipient name, five address lines and postcode are independent strings. None is required or
    ''' validated here, and an absent line stays Nothing.
    ''' </summary>
    Private _nvCorrespondenceName As String
    Private _nvCorrespondenceAddr1 As String
    Private _nvCorrespondenceAddr2 As String
    Private _nvCorrespondenceAddr3 As String
    Private _nvCorrespondenceAddr4 As String
    Private _nvCorrespondenceAddr5 As String
    Private _nvCorrespondencePostCode As String
    ''' <summary>
    ''' Signatory name, title and phone number are plain text carried for the letter.
    ''' </summary>
    Private _nvSignatoryName As String
    Private _nvSignatoryTitle As String
    Private _nvSignatoryPhoneNumber As String
    Private _intReasonID As Integer
    Private _intAssignedTo As Integer
    ''' <summary>
    ''' Operation name as free text; this class does not restrict its values.
    ''' </summary>
    Private _nvOperation As String
    ''' <summary>
    ''' Event time as text, kept alongside dtEventDateTime. Nothing in this class converts between
    ''' the two, so they can disagree.
    ''' </summary>
    Private _nvEventDateTime As String
    ''' <summary>
    ''' Both MIME type fields are Integer codes; this class attaches no meaning to their values.
    ''' </summary>
    Private _intStoredMIMEType As Integer
    Private _intOutputMIMEType As Integer
    Private _nvOriginalFileName As String
    ''' <summary>
    ''' Stored data carried as a String; the class does no encoding or decoding of it.
    ''' </summary>
    Private _VBStoredData As String
    ''' <summary>
    ''' Reads False when the request omits bitAddress.
    ''' </summary>
    Private _bitAddress As Boolean
    Private _ntxtLetterContent As String
#End Region

#Region "Getter Setter"

    ''' <summary>
    ''' These setters omit ByVal, which is still the VB default, so assigning never affects the
    ''' caller's variable.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(value As Integer)
            _intTicketID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(value As Integer)
            _intAttendantId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' This stage id field is a true Integer, unlike the String-backed stage ids of the other
    ''' request classes, so no text conversion happens.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(value As Integer)
            _intStageId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ntxtEventNotes")> _
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(value As String)
            _ntxtEventNotes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ntxtTicketCorrespodenceTextForMerge")> _
    Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return _ntxtTicketCorrespodenceTextForMerge
        End Get
        Set(value As String)
            _ntxtTicketCorrespodenceTextForMerge = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCorrespondenceName")> _
    Public Property nvCorrespondenceName() As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(value As String)
            _nvCorrespondenceName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr1")> _
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(value As String)
            _nvCorrespondenceAddr1 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr2")> _
    Public Property nvCorrespondenceAddr2() As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(value As String)
            _nvCorrespondenceAddr2 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr3")> _
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(value As String)
            _nvCorrespondenceAddr3 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr4")> _
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(value As String)
            _nvCorrespondenceAddr4 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr5")> _
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(value As String)
            _nvCorrespondenceAddr5 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCorrespondencePostCode")> _
    Public Property nvCorrespondencePostCode() As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(value As String)
            _nvCorrespondencePostCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvSignatoryName")> _
    Public Property nvSignatoryName() As String
        Get
            Return _nvSignatoryName
        End Get
        Set(value As String)
            _nvSignatoryName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvSignatoryTitle")> _
    Public Property nvSignatoryTitle() As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(value As String)
            _nvSignatoryTitle = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvSignatoryPhoneNumber")> _
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(value As String)
            _nvSignatoryPhoneNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Reason and assignee ids stay at 0 when the request leaves them out.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(value As Integer)
            _intReasonID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAssignedTo")> _
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(value As Integer)
            _intAssignedTo = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvOperation")> _
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(value As String)
            _nvOperation = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvEventDateTime")> _
    Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(value As String)
            _nvEventDateTime = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvOriginalFileName")> _
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(value As String)
            _nvOriginalFileName = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("VBStoredData")> _
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(value As String)
            _VBStoredData = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intStoredMIMEType")> _
    Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(value As Integer)
            _intStoredMIMEType = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intOutputMIMEType")> _
    Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEType
        End Get
        Set(value As Integer)
            _intOutputMIMEType = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("bitAddress")> _
    Public Property bitAddress() As Boolean
        Get
            Return _bitAddress
        End Get
        Set(value As Boolean)
            _bitAddress = value
        End Set
    End Property
    ''' <summary>
    ''' Letter content is a separate string from the merge text and event notes; the class keeps all
    ''' three independently.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("ntxtLetterContent")> _
    Public Property ntxtLetterContent() As String
        Get
            Return _ntxtLetterContent
        End Get
        Set(value As String)
            _ntxtLetterContent = value
        End Set
    End Property

#End Region
End Class
''' <summary>
''' Response contract for the letter request: two strings that stay Nothing, and are omitted from
''' the XML, until set.
''' </summary>
<System.Xml.Serialization.XmlRoot("letterOutResponseInfo")> _
Public Class letterOutResponseInfo

#Region "Attributes"
    Private _ErrorCode As String
    Private _ErrorMessage As String
#End Region

#Region "Getter/Setters"
    <System.Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property
#End Region
End Class
