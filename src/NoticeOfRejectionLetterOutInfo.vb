Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' Request for a notice-of-rejection letter, read from XML under the root
''' NoticeOfRejectionletterOutRequestInfo. Each property maps to an element of the same name.
''' Elements the caller leaves out keep their defaults: 0, False, Nothing or Date.MinValue.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("NoticeOfRejectionletterOutRequestInfo")> _
Public Class NoticeOfRejectionletterOutRequestInfo

    Private _intTicketID As Integer

    Private _intAttendantId As Integer

    Private _dtEventDateTime As Date

    Private _intStageId As Integer

    Private _ntxtEventNotes As String

    Private _ntxtTicketCorrespodenceTextForMerge As String

    Private _nvCorrespondenceName As String

    ''' <summary>
    ''' The five address lines and the post code are independent optional strings. A shorter address
    ''' simply leaves the later lines as Nothing.
    ''' </summary>
    Private _nvCorrespondenceAddr1 As String

    Private _nvCorrespondenceAddr2 As String

    Private _nvCorrespondenceAddr3 As String

    Private _nvCorrespondenceAddr4 As String

    Private _nvCorrespondenceAddr5 As String

    Private _nvCorrespondencePostCode As String

    Private _nvSignatoryName As String

    Private _nvSignatoryTitle As String

    Private _nvSignatoryPhoneNumber As String

    Private _intReasonID As Integer

    Private _intAssignedTo As Integer

    Private _nvOperation As String

    ''' <summary>
    ''' The event time can arrive twice: typed as a Date in dtEventDateTime and as free text here.
    ''' Nothing in this class keeps the two in agreement.
    ''' </summary>
    Private _nvEventDateTime As String

    Private _bitAddress As Boolean

    ''' <summary>
    ''' Both MIME type codes are stored as plain integers, with no range check in this class.
    ''' </summary>
    Private _intStoredMIMEType As Integer

    Private _intOutputMIMEType As Integer

    Private _nvOriginalFileName As String

    ''' <summary>
    ''' VBStoredData is typed as a string, so any stored binary content must arrive in a text
    ''' encoding that the client and the consumer agree on.
    ''' </summary>
    Private _VBStoredData As String

    Private _ntxtLetterContent As String

    ''' <summary>
    ''' XmlSerializer needs a parameterless constructor. It sets nothing, so every field starts at
    ''' its type default.
    ''' </summary>
    Public Sub New()

    End Sub

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set
            ' A Set block with no parameter list gets an implicit parameter named value, typed as
            ' the property type.
            Me._intTicketID = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return Me._intAttendantId
        End Get
        Set
            Me._intAttendantId = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return Me._dtEventDateTime
        End Get
        Set
            Me._dtEventDateTime = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("intStageID")> _
    Public Property intStageID() As Integer
        Get
            ' The property and element are named intStageID while the field is _intStageId. Visual
            ' Basic identifiers ignore case, but the XML element is case-sensitive and must be
            ' sent as intStageID.
            Return Me._intStageId
        End Get
        Set
            Me._intStageId = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("ntxtEventNotes")> _
    Public Property ntxtEventNotes() As String
        Get
            Return Me._ntxtEventNotes
        End Get
        Set
            Me._ntxtEventNotes = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("ntxtTicketCorrespodenceTextForMerge")> _
    Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return Me._ntxtTicketCorrespodenceTextForMerge
        End Get
        Set
            Me._ntxtTicketCorrespodenceTextForMerge = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvCorrespondenceName")> _
    Public Property nvCorrespondenceName() As String
        Get
            Return Me._nvCorrespondenceName
        End Get
        Set
            Me._nvCorrespondenceName = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvCorrespondenceAddr1")> _
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return Me._nvCorrespondenceAddr1
        End Get
        Set
            Me._nvCorrespondenceAddr1 = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvCorrespondenceAddr2")> _
    Public Property nvCorrespondenceAddr2() As String
        Get
            Return Me._nvCorrespondenceAddr2
        End Get
        Set
            Me._nvCorrespondenceAddr2 = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvCorrespondenceAddr3")> _
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return Me._nvCorrespondenceAddr3
        End Get
        Set
            Me._nvCorrespondenceAddr3 = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvCorrespondenceAddr4")> _
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return Me._nvCorrespondenceAddr4
        End Get
        Set
            Me._nvCorrespondenceAddr4 = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvCorrespondenceAddr5")> _
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return Me._nvCorrespondenceAddr5
        End Get
        Set
            Me._nvCorrespondenceAddr5 = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvCorrespondencePostCode")> _
    Public Property nvCorrespondencePostCode() As String
        Get
            Return Me._nvCorrespondencePostCode
        End Get
        Set
            Me._nvCorrespondencePostCode = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvSignatoryName")> _
    Public Property nvSignatoryName() As String
        Get
            Return Me._nvSignatoryName
        End Get
        Set
            Me._nvSignatoryName = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvSignatoryTitle")> _
    Public Property nvSignatoryTitle() As String
        Get
            Return Me._nvSignatoryTitle
        End Get
        Set
            Me._nvSignatoryTitle = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvSignatoryPhoneNumber")> _
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return Me._nvSignatoryPhoneNumber
        End Get
        Set
            Me._nvSignatoryPhoneNumber = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set
            Me._intReasonID = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvEventDateTime")> _
    Public Property nvEventDateTime() As String
        Get
            Return Me._nvEventDateTime
        End Get
        Set
            Me._nvEventDateTime = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("bitAddress")> _
    Public Property bitAddress() As Boolean
        Get
            Return Me._bitAddress
        End Get
        Set
            Me._bitAddress = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("intAssignedTo")> _
    Public Property intAssignedTo() As Integer
        Get
            Return Me._intAssignedTo
        End Get
        Set
            Me._intAssignedTo = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("nvOriginalFileName")> _
    Public Property nvOriginalFileName() As String
        Get
            Return Me._nvOriginalFileName
        End Get
        Set
            Me._nvOriginalFileName = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("VBStoredData")> _
    Public Property VBStoredData() As String
        Get
            Return Me._VBStoredData
        End Get
        Set
            Me._VBStoredData = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("intStoredMIMEType")> _
    Public Property intStoredMIMEType() As Integer
        Get
            Return Me._intStoredMIMEType
        End Get
        Set
            Me._intStoredMIMEType = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("intOutputMIMEType")> _
    Public Property intOutputMIMEType() As Integer
        Get
            Return Me._intOutputMIMEType
        End Get
        Set
            Me._intOutputMIMEType = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("ntxtLetterContent")> _
    Public Property ntxtLetterContent() As String
        Get
            Return Me._ntxtLetterContent
        End Get
        Set
            Me._ntxtLetterContent = value
        End Set
    End Property
End Class

'''<remarks/>
<System.Xml.Serialization.XmlRootAttribute("NoticeOfRejectionletterOutResponseInfo")> _
Public Class NoticeOfRejectionletterOutResponseInfo

    ''' <summary>
    ''' Unlike the other response classes, this one gives its fields no initial values. An
    ''' unassigned ErrorCode or ErrorMessage is therefore Nothing, and XmlSerializer leaves that
    ''' element out of the reply.
    ''' </summary>
    Private _ErrorCode As String

    Private _ErrorMessage As String

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to create the reply. Because it assigns
    ''' nothing, both strings begin as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set
            Me._ErrorCode = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            Me._ErrorMessage = value
        End Set
    End Property
End Class
