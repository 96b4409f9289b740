' Defines the XML shapes of the request and response for the Notice of Acceptance Letter Out TMA
' 2004 web method. XmlSerializer binds each request property by the element name in its XmlElement
' attribute, matched case-sensitively, and leaves any element the client omits at its type
' default. The web service assigns the whole request to BO_TicketTMA2004 and runs its
' NoticeOfAcceptanceLetterOutTMA2004 step. It copies back only ErrorCode and ErrorMessage, so no
' request field is echoed in the response.
Imports System.Web.Services
Imports System.Xml.Serialization

''' <summary>
''' Class to hold information to perform the Notice of Acceptance Letter Out action
''' </summary>
<XmlRoot("NoticeOfAcceptanceLetterOutTMA2004RequestInfo")>
Public Class NoticeOfAcceptanceLetterOutTMA2004RequestInfo
    ''' <summary>
    ''' Id of the letter out ticket
    ''' </summary>
    Private _intTicketID As Integer
    ''' <summary>
    ''' Attendant Id who changes the ticket stage
    ''' </summary>
    Private _intAttendantId As Integer
    ''' <summary>
    ''' Event date and time
    ''' </summary>
    Private _dtEventDateTime As Date
    ''' <summary>
    ''' Stage Id of the ticket
    ''' </summary>
    Private _intStageId As Integer

    Private _ntxtEventNotes As String
    ''' <summary>
    ''' The field, property and element all use this exact spelling, and the client must send the
    ''' element with it for the value to bind.
    ''' </summary>
    Private _ntxtTicketCorrespodenceTextForMerge As String
    Private _nvCorrespondenceName As String
    ''' <summary>
    ''' The five address lines and the post code travel as separate elements. One that is left out
    ''' stays Nothing, while an empty element such as &lt;nvCorrespondenceAddr3/&gt; gives an empty
    ''' string.
    ''' </summary>
    Private _nvCorrespondenceAddr1 As String
    Private _nvCorrespondenceAddr2 As String
    Private _nvCorrespondenceAddr3 As String
    Private _nvCorrespondenceAddr4 As String
    Private _nvCorrespondenceAddr5 As String
    Private _nvCorrespondencePostCode As String
    ''' <summary>
    ''' The signatory name, title and phone number are plain strings; this class checks neither
    ''' their format nor their length.
    ''' </summary>
    Private _nvSignatoryName As String
    Private _nvSignatoryTitle As String
    Private _nvSignatoryPhoneNumber As String
    Private _intReasonID As Integer


    Private _intAssignedTo As Integer
    Private _nvOperation As String
    Private _nvEventDateTime As String
    Private _bitAddress As Boolean
    Private _intStoredMIMEType As Int32
    Private _intOutputMIMEType As Int32
    Private _nvOriginalFileName As String
    Private _VBStoredData As String
    Private _ntxtLetterContent As String
    ''' <summary>
    ''' An omitted Integer element reads as 0, so a missing ticket id cannot be told apart from a
    ''' sent 0 once the request is bound.
    ''' </summary>
    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property
    ''' <summary>
    ''' A missing element leaves DateTime.MinValue. Text not in xs:dateTime form makes
    ''' deserialization of the whole request fail before the web method body runs.
    ''' </summary>
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property
    <XmlElement("ntxtEventNotes")>
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal value As String)
            _ntxtEventNotes = value
        End Set
    End Property
    <XmlElement("ntxtTicketCorrespodenceTextForMerge")>
    Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return _ntxtTicketCorrespodenceTextForMerge
        End Get
        Set(ByVal value As String)
            _ntxtTicketCorrespodenceTextForMerge = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceName")>
    Public Property nvCorrespondenceName() As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceName = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr1")>
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr1 = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr2")>
    Public Property nvCorrespondenceAddr2() As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr2 = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr3")>
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr3 = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr4")>
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr4 = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr5")>
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr5 = value
        End Set
    End Property
    <XmlElement("nvCorrespondencePostCode")>
    Public Property nvCorrespondencePostCode() As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(ByVal value As String)
            _nvCorrespondencePostCode = value
        End Set
    End Property
    <XmlElement("nvSignatoryName")>
    Public Property nvSignatoryName() As String
        Get
            Return _nvSignatoryName
        End Get
        Set(ByVal value As String)
            _nvSignatoryName = value
        End Set
    End Property
    <XmlElement("nvSignatoryTitle")>
    Public Property nvSignatoryTitle() As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(ByVal value As String)
            _nvSignatoryTitle = value
        End Set
    End Property
    <XmlElement("nvSignatoryPhoneNumber")>
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(ByVal value As String)
            _nvSignatoryPhoneNumber = value
        End Set
    End Property
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
    ''' <summary>
    ''' This carries the event time as text alongside the Date-typed dtEventDateTime. The two are
    ''' bound independently, and nothing in this class keeps them in step or parses one from the
    ''' other.
    ''' </summary>
    <XmlElement("nvEventDateTime")>
    Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(ByVal value As String)
            _nvEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer accepts true, false, 1 or 0 here; an omitted element reads as False.
    ''' </summary>
    <XmlElement("bitAddress")>
    Public Property bitAddress() As Boolean
        Get
            Return _bitAddress
        End Get
        Set(ByVal value As Boolean)
            _bitAddress = value
        End Set
    End Property

    <XmlElement("intAssignedTo")>
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intAssignedTo = value
        End Set
    End Property

    ''' <summary>
    ''' The name is kept exactly as sent; this class neither strips path parts nor checks the
    ''' extension.
    ''' </summary>
    <XmlElement("nvOriginalFileName")>
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal value As String)
            _nvOriginalFileName = value
        End Set
    End Property

    ''' <summary>
    ''' As a String, any stored content must arrive already encoded as text inside the XML; this
    ''' class does no encoding or decoding.
    ''' </summary>
    <XmlElement("VBStoredData")>
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(ByVal value As String)
            _VBStoredData = value
        End Set
    End Property
    ''' <summary>
    ''' Int32 is the same type as Integer, so this and intOutputMIMEType serialize as plain integer
    ''' elements. Nothing in this class maps a number to a MIME type or checks its range.
    ''' </summary>
    <XmlElement("intStoredMIMEType")>
    Public Property intStoredMIMEType() As Int32
        Get
            Return _intStoredMIMEType
        End Get
        Set(ByVal value As Int32)
            _intStoredMIMEType = value
        End Set
    End Property
    <XmlElement("intOutputMIMEType")>
    Public Property intOutputMIMEType() As Int32
        Get
            Return _intOutputMIMEType
        End Get
        Set(ByVal value As Int32)
            _intOutputMIMEType = value
        End Set
    End Property
    <XmlElement("ntxtLetterContent")>
    Public Property ntxtLetterContent() As String
        Get
            Return _ntxtLetterContent
        End Get
        Set(ByVal value As String)
            _ntxtLetterContent = value
        End Set
    End Property
End Class

''' <summary>
''' Holds information regarding the Notice of Acceptance Letter Out action
''' </summary>
<XmlRoot("NoticeOfAcceptanceLetterOutTMA2004ResponseInfo")>
Public Class NoticeOfAcceptanceLetterOutTMA2004ResponseInfo
    ''' <summary>
    ''' The service fills this from the business step's code or, when that step throws, from
    ''' Err.Number converted to text.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    ''' <summary>
    ''' This holds the business step's message, or the exception message when that step throws.
    ''' </summary>
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
