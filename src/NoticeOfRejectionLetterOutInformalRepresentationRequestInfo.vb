' Carries the data for a rejection letter on an informal representation: ticket and stage
' identifiers, event time and notes, the correspondence address, signatory details, a reason, and
' stored document content with its MIME type codes. Each value is a read/write property over a
' private field, tagged for XmlSerializer.
Imports System.Xml.Serialization
''' <summary>
''' When this class is serialized directly, XmlSerializer uses this attribute text as the root
''' element name, and it differs from the class name.
''' </summary>
<XmlRoot("NoticeOfRejectionletterOutInformal RepresentationRequestInfo")>
Public Class NoticeOfRejectionLetterOutInformalRepresentationRequestInfo
    ''' <summary>
    ''' Integer identifiers default to 0 when their element is absent from the request.
    ''' </summary>
    Private _intTicketID As Integer
    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(value As Integer)
            _intTicketID = value
        End Set
    End Property
    ''' <summary>
    ''' The field uses the casing intAttendantId, unlike intAttendantID in the fine request. XML
    ''' element names are case-sensitive, so callers must match this exact spelling.
    ''' </summary>
    Private _intAttendantId As Integer
    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(value As Integer)
            _intAttendantId = value
        End Set
    End Property
    ''' <summary>
    ''' A plain Date, not nullable, so an unset value is Date.MinValue. The string nvEventDateTime
    ''' below is held independently of it.
    ''' </summary>
    Private _dtEventDateTime As Date
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(value As Date)
            _dtEventDateTime = value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is spelled _intStageId, but the property and XML element are intStageID,
    ''' and the element name is what callers must send.
    ''' </summary>
    Private _intStageId As Integer
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(value As Integer)
            _intStageId = value
        End Set
    End Property
    ''' <summary>
    ''' Free text. It is Nothing when the element is absent and an empty string when the element is
    ''' empty.
    ''' </summary>
    Private _ntxtEventNotes As String
    <XmlElement("ntxtEventNotes")>
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(value As String)
            _ntxtEventNotes = value
        End Set
    End Property
    ''' <summary>
    ''' The element name keeps the spelling "Correspodence" from the property, so callers must send
    ''' exactly this name.
    ''' </summary>
    Private _ntxtTicketCorrespodenceTextForMerge As String
    <XmlElement("ntxtTicketCorrespodenceTextForMerge")>
    Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return _ntxtTicketCorrespodenceTextForMerge
        End Get
        Set(value As String)
            _ntxtTicketCorrespodenceTextForMerge = value
        End Set
    End Property
    ''' <summary>
    ''' The name together with five address lines and a postcode form the correspondence block. All
    ''' of them are independent strings, and none is required by this class.
    ''' </summary>
    Private _nvCorrespondenceName As String
    <XmlElement("nvCorrespondenceName")>
    Public Property nvCorrespondenceName() As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(value As String)
            _nvCorrespondenceName = value
        End Set
    End Property
    Private _nvCorrespondenceAddr1 As String
    <XmlElement("nvCorrespondenceAddr1")>
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(value As String)
            _nvCorrespondenceAddr1 = value
        End Set
    End Property
    Private _nvCorrespondenceAddr2 As String
    <XmlElement("nvCorrespondenceAddr2")>
    Public Property nvCorrespondenceAddr2() As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(value As String)
            _nvCorrespondenceAddr2 = value
        End Set
    End Property
    Private _nvCorrespondenceAddr3 As String
    <XmlElement("nvCorrespondenceAddr3")>
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(value As String)
            _nvCorrespondenceAddr3 = value
        End Set
    End Property
    Private _nvCorrespondenceAddr4 As String
    <XmlElement("nvCorrespondenceAddr4")>
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(value As String)
            _nvCorrespondenceAddr4 = value
        End Set
    End Property
    Private _nvCorrespondenceAddr5 As String
    <XmlElement("nvCorrespondenceAddr5")>
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(value As String)
            _nvCorrespondenceAddr5 = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as free text, with no format check here.
    ''' </summary>
    Private _nvCorrespondencePostCode As String
    <XmlElement("nvCorrespondencePostCode")>
    Public Property nvCorrespondencePostCode() As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(value As String)
            _nvCorrespondencePostCode = value
        End Set
    End Property
    ''' <summary>
    ''' Name, title and phone number for the signatory, each passed through as a string without
    ''' checks.
    ''' </summary>
    Private _nvSignatoryName As String
    <XmlElement("nvSignatoryName")>
    Public Property nvSignatoryName() As String
        Get
            Return _nvSignatoryName
        End Get
        Set(value As String)
            _nvSignatoryName = value
        End Set
    End Property
    Private _nvSignatoryTitle As String
    <XmlElement("nvSignatoryTitle")>
    Public Property nvSignatoryTitle() As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(value As String)
            _nvSignatoryTitle = value
        End Set
    End Property
    Private _nvSignatoryPhoneNumber As String
    <XmlElement("nvSignatoryPhoneNumber")>
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(value As String)
            _nvSignatoryPhoneNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Integer, defaulting to 0 when absent.
    ''' </summary>
    Private _intReasonID As Integer
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(value As Integer)
            _intReasonID = value
        End Set
    End Property
    Private _nvOperation As String
    ''' <summary>
    ''' Held as text. Nothing here parses it or ties it to dtEventDateTime.
    ''' </summary>
    Private _nvEventDateTime As String
    <XmlElement("nvEventDateTime")>
    Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(value As String)
            _nvEventDateTime = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean, so an absent element deserializes as False.
    ''' </summary>
    Private _bitAddress As Boolean
    <XmlElement("bitAddress")>
    Public Property bitAddress() As Boolean
        Get
            Return _bitAddress
        End Get
        Set(value As Boolean)
            _bitAddress = value
        End Set
    End Property
    ''' <summary>
    ''' Integer, defaulting to 0 when absent.
    ''' </summary>
    Private _intAssignedTo As Integer
    <XmlElement("intAssignedTo")>
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(value As Integer)
            _intAssignedTo = value
        End Set
    End Property
    ''' <summary>
    ''' nvOriginalFileName, VBStoredData and the two MIME type codes describe stored document
    ''' content. VBStoredData is a string, so any binary content must already be in text form.
    ''' </summary>
    Private _nvOriginalFileName As String
    <XmlElement("nvOriginalFileName")>
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(value As String)
            _nvOriginalFileName = value
        End Set
    End Property
    Private _VBStoredData As String
    <XmlElement("VBStoredData")>
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(value As String)
            _VBStoredData = value
        End Set
    End Property
    ''' <summary>
    ''' The stored and output MIME type codes are separate Integers and default to 0 when absent.
    ''' </summary>
    Private _intStoredMIMEType As Integer
    <XmlElement("intStoredMIMEType")>
    Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(value As Integer)
            _intStoredMIMEType = value
        End Set
    End Property
    Private _intOutputMIMEtype As Integer
    <XmlElement("intOutputMIMEType")>
    Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEtype
        End Get
        Set(value As Integer)
            _intOutputMIMEtype = value
        End Set
    End Property
    ''' <summary>
    ''' Letter content as a string, passed through unchanged by this class.
    ''' </summary>
    Private _ntxtLetterContent As String
    <XmlElement("ntxtLetterContent")>
    Public Property ntxtLetterContent() As String
        Get
            Return _ntxtLetterContent
        End Get
        Set(value As String)
            _ntxtLetterContent = value
        End Set
    End Property

End Class
