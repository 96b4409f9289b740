' Exposes one SOAP web method that passes a deserialized notice-of-acceptance request to
' BO.BO_Ticket, runs the informal letter-out action there, and returns only an error code and
' message. The request class carries ticket, event, correspondence address, signatory, MIME and
' letter content values as XML elements. The web method reads none of these values itself; it
' assigns the whole object to the business object before calling the action. The response class is
' the only thing sent back. It is filled either from the business object's own response or from
' the exception caught around the call.
Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services.Protocols
Imports System
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/",
    Description:="This web service contains the functions to perform the Notice of Acceptance Letter Out Informal action.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class NOALetterOutInformalRepresentationTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The response is built in a separate object and not taken from the business object, so the
    ''' values are copied out before the Using block disposes objBO_Ticket. The request must be
    ''' assigned before NoticeOfAcceptanceLetterOutInformal runs, because the action takes its input
    ''' from that property and not from an argument.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Notice Of Acceptance Letter Out Informal action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function NoticeOfAcceptanceLetterOutInformal(ByVal objRequest As NoticeOfAcceptanceLetterOutInformalRequestInfo) As NoticeOfAcceptanceLetterOutInformalResponseInfo
        Dim objNoticeOfAcceptanceLetterOutInformalResponseInfo As New NoticeOfAcceptanceLetterOutInformalResponseInfo
        ' Using makes sure BO_Ticket is disposed whether the action returns normally or throws.
        ' The Try sits inside it, so an exception is turned into a response before disposal
        ' happens.
        Using objBO_Ticket As New BO.BO_Ticket
            With objBO_Ticket
                ' This assignment sits outside the Try, so an exception raised here is not
                ' converted into an error response and reaches the caller as a SOAP fault instead.
                .NoticeOfAcceptanceLetterOutInformalRequestInfo = objRequest
                Try
                    .NoticeOfAcceptanceLetterOutInformal()
                    ' Only the code and message are copied across. Nothing else the business
                    ' object holds after the action reaches the caller.
                    objNoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorCode = objBO_Ticket.NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorCode
                    objNoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorMessage = objBO_Ticket.NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' Inside a Catch the Visual Basic Err object reflects the caught exception.
                    ' Its Integer number is converted with CStr to fit the String field, while
                    ' ex.Message carries the readable reason.
                    objNoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorCode = CStr(Err.Number)
                    objNoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        ' Assigning to the function name sets the return value. The same object type comes back on
        ' success and failure, so callers tell them apart only by ErrorCode and ErrorMessage.
        NoticeOfAcceptanceLetterOutInformal = objNoticeOfAcceptanceLetterOutInformalResponseInfo
    End Function
End Class

''' <summary>
''' XmlRoot fixes the element name used when this class is the root of a serialized document. Each
''' XmlElement name below is the exact, case-sensitive name a caller's XML must use.
''' </summary>
<XmlRoot("NoticeOfAcceptanceLetterOutInformalRequestInfo")>
Public Class NoticeOfAcceptanceLetterOutInformalRequestInfo
    ''' <summary>
    ''' Integer fields whose element is missing from the request keep the default 0, so a ticket ID
    ''' of 0 means none was sent.
    ''' </summary>
    Private _intTicketID As Integer
    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    Private _intAttendantId As Integer
    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set
    End Property
    ''' <summary>
    ''' DateTime is a value type, so a missing element leaves DateTime.MinValue rather than no
    ''' value. nvEventDateTime further down carries an event date and time as text in a separate
    ''' element.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is spelled intStageId, but the property and element are intStageID;
    ''' callers must match the element's casing.
    ''' </summary>
    Private _intStageId As Integer
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property
    ''' <summary>
    ''' String fields whose element is missing stay Nothing, so any code reading this request has to
    ''' allow for null text as well as empty text.
    ''' </summary>
    Private _ntxtEventNotes As String
    <XmlElement("ntxtEventNotes")>
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal Value As String)
            _ntxtEventNotes = Value
        End Set
    End Property
    ''' <summary>
    ''' The merge text is a separate element from ntxtLetterContent near the end of the class; each
    ''' is carried through unchanged.
    ''' </summary>
    Private _ntxtTicketCorrespodenceTextForMerge As String
    <XmlElement("ntxtTicketCorrespodenceTextForMerge")>
    Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return _ntxtTicketCorrespodenceTextForMerge
        End Get
        Set(ByVal Value As String)
            _ntxtTicketCorrespodenceTextForMerge = Value
        End Set
    End Property
    Private _nvCorrespondenceName As String
    <XmlElement("nvCorrespondenceName")>
    Public Property nvCorrespondenceName() As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceName = Value
        End Set
    End Property
    ''' <summary>
    ''' The correspondence address is split into five line elements plus nvCorrespondencePostCode.
    ''' Each line is independent, so unused lines can be left out or sent empty.
    ''' </summary>
    Private _nvCorrespondenceAddr1 As String
    <XmlElement("nvCorrespondenceAddr1")>
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr1 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr2 As String
    <XmlElement("nvCorrespondenceAddr2")>
    Public Property nvCorrespondenceAddr2() As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr2 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr3 As String
    <XmlElement("nvCorrespondenceAddr3")>
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr3 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr4 As String
    <XmlElement("nvCorrespondenceAddr4")>
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr4 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr5 As String
    <XmlElement("nvCorrespondenceAddr5")>
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr5 = Value
        End Set
    End Property
    Private _nvCorrespondencePostCode As String
    <XmlElement("nvCorrespondencePostCode")>
    Public Property nvCorrespondencePostCode() As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(ByVal Value As String)
            _nvCorrespondencePostCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Signatory name, title and phone number travel as three separate string elements with no
    ''' checks in this class.
    ''' </summary>
    Private _nvSignatoryName As String
    <XmlElement("nvSignatoryName")>
    Public Property nvSignatoryName() As String
        Get
            Return _nvSignatoryName
        End Get
        Set(ByVal Value As String)
            _nvSignatoryName = Value
        End Set
    End Property
    Private _nvSignatoryTitle As String
    <XmlElement("nvSignatoryTitle")>
    Public Property nvSignatoryTitle() As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(ByVal Value As String)
            _nvSignatoryTitle = Value
        End Set
    End Property

    Private _nvSignatoryPhoneNumber As String
    <XmlElement("nvSignatoryPhoneNumber")>
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(ByVal Value As String)
            _nvSignatoryPhoneNumber = Value
        End Set
    End Property

    Private _intReasonID As Integer
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    Private _nvEventDateTime As String
    <XmlElement("nvEventDateTime")>
    Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(ByVal Value As String)
            _nvEventDateTime = Value
        End Set
    End Property

    ''' <summary>
    ''' A Boolean element that is absent deserializes as False.
    ''' </summary>
    Private _bitAddress As Boolean
    <XmlElement("bitAddress")>
    Public Property bitAddress() As Boolean
        Get
            Return _bitAddress
        End Get
        Set(ByVal Value As Boolean)
            _bitAddress = Value
        End Set
    End Property

    Private _intAssignedTo As Integer
    <XmlElement("intAssignedTo")>
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intAssignedTo = Value
        End Set
    End Property

    ''' <summary>
    ''' The stored and output MIME types are plain integers here; this class does no mapping between
    ''' them.
    ''' </summary>
    Private _intStoredMIMEType As Integer
    <XmlElement("intStoredMIMEType")>
    Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intStoredMIMEType = Value
        End Set
    End Property

    Private _intOutputMIMEType As Integer
    <XmlElement("intOutputMIMEType")>
    Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intOutputMIMEType = Value
        End Set
    End Property
    ''' <summary>
    ''' The original file name and VBStoredData are plain strings, so any binary content has to
    ''' arrive already encoded as text.
    ''' </summary>
    Private _nvOriginalFileName As String
    <XmlElement("nvOriginalFileName")>
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            _nvOriginalFileName = Value
        End Set
    End Property

    Private _VBStoredData As String
    <XmlElement("VBStoredData")>
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(ByVal Value As String)
            _VBStoredData = Value
        End Set
    End Property

    Private _ntxtLetterContent As String
    <XmlElement("ntxtLetterContent")>
    Public Property ntxtLetterContent() As String
        Get
            Return _ntxtLetterContent
        End Get
        Set(ByVal Value As String)
            _ntxtLetterContent = Value
        End Set
    End Property

End Class
''' <summary>
''' There is no constructor setting defaults, so both fields stay Nothing until the web method fills
''' them. XmlSerializer leaves out string elements whose value is Nothing.
''' </summary>
<XmlRoot("NoticeOfAcceptanceLetterOutInformalResponseInfo")>
Public Class NoticeOfAcceptanceLetterOutInformalResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

End Class
