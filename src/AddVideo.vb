' Exposes a SOAP web method that passes a request to attach a video to a ticket on to the business
' layer and reports back only an error code and message. The request is placed on a BO.BO_Ticket
' instance and its AddVideo is invoked. The error fields that the business object leaves in its
' own addVideoResponseInfo are then copied into a fresh response for the caller. An exception
' thrown by AddVideo or by reading its result is turned into that code and message instead of
' reaching the client. The two data classes fix the XML element names the serializer reads and
' writes.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Web.Script.Services

<WebService(Namespace:="http://www.torriza.example/", Description:="This web service contains the function to add the Video File for selected ticket.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AddVideo
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' </summary>
    ''' <param name="objRequest">{"binAttachment":"AttachmentContent","nvOriginalFileName":"videographOriginalFileName","intTicketID":3976,"intAttendantID":1,"ntxtTextDesc":"videopgraphTextDescription","intStageID":"50","dtEventDateTime":"2013-02-07T12:37:46.557","intReasonID":95}</param>
    ''' <returns>{"ErrorMessage":"","ErrorCode":0}</returns>
    <WebMethod(Description:="AddVideo Web service method to add Videograph for selected ticket , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function AddVideo(ByVal objRequest As addVideoRequestInfo) As addVideoResponseInfo
        ' Created before the Try so the success path and the Catch path fill the same object.
        Dim objaddVideoResponseInfo As New addVideoResponseInfo()
        Dim objBO_Ticket As New BO.BO_Ticket()
        With objBO_Ticket
            ' The request has to be assigned before AddVideo runs, because that call takes no
            ' arguments and the business object works from this property.
            .addVideoRequestInfo = objRequest
            Try
                .AddVideo()
                ' Only the two error fields are copied across, so anything else the business
                ' object puts in its response is not returned to the caller.
                objaddVideoResponseInfo.ErrorCode = objBO_Ticket.addVideoResponseInfo.ErrorCode
                objaddVideoResponseInfo.ErrorMessage = objBO_Ticket.addVideoResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The Visual Basic runtime sets Err.Number from the exception just caught.
                ' ErrorCode is a String, so the number is stored as text, and the exception text
                ' becomes ErrorMessage.
                objaddVideoResponseInfo.ErrorCode = Err.Number
                objaddVideoResponseInfo.ErrorMessage = ex.Message

            End Try
        End With
        objBO_Ticket = Nothing
        Return objaddVideoResponseInfo

    End Function
End Class

''' <summary>
''' Result of AddVideo. The constructor starts both fields as empty strings rather than Nothing, so
''' a new instance serializes both elements even if nothing else sets them.
''' </summary>
<XmlRootAttribute("addVideoResponseInfo")> _
Public Class addVideoResponseInfo

#Region " private members "

    Private _ErrorCode As String
    Private _ErrorMessage As String
#End Region

#Region " properties "
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

#End Region

#Region " constructor "
    Public Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub

#End Region

End Class

''' <summary>
''' Input bound by the XmlElement names below. When an element is missing from the request, the
''' Integer properties keep 0, dtEventDateTime keeps the default Date, and the String properties
''' stay Nothing.
''' </summary>
<XmlRootAttribute("addVideoRequestInfo")> _
Public Class addVideoRequestInfo
#Region " private members "

    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intStageID As Integer
    Private _dtEventDateTime As Date
    Private _intReasonID As Integer
    ''' <summary>
    ''' The attachment content travels as a string, not a byte array, and is handed to the business
    ''' layer unchanged.
    ''' </summary>
    Private _binAttachment As String
    Private _ntxtTextDesc As String
    Private _nvOriginalFileName As String
    Private _nvLocaleID As String

#End Region

#Region " properties "

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
    <XmlElement("binAttachment")> _
    Public Property binAttachment() As String
        Get
            Return _binAttachment
        End Get
        Set(ByVal value As String)
            _binAttachment = value
        End Set
    End Property
    <XmlElement("ntxtTextDesc")> _
    Public Property ntxtTextDesc() As String
        Get
            Return _ntxtTextDesc
        End Get
        Set(ByVal value As String)
            _ntxtTextDesc = value
        End Set
    End Property
    <XmlElement("nvOriginalFileName")> _
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal value As String)
            _nvOriginalFileName = value
        End Set
    End Property

    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property
#End Region
End Class
