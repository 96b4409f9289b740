' Exposes one SOAP web method that passes a court-result request for a ticket to BO_Object, runs
' its CourtResult method, and returns that object's error code and message in a new response.
' Exceptions from the business call are caught and reported through the same two fields, so the
' client reads a response either way. The request and response classes fix the XML element names
' used on the wire.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.WebService
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' WebService for the Web Service CourtResult.asmx
''' Contains the function required for CourtResult operation on selected ticket
''' </summary>
''' <remarks></remarks>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Court Result selected Ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class CourtResult
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Callers learn the outcome from ErrorCode and ErrorMessage; exceptions thrown by CourtResult
    ''' do not reach them as SOAP faults.
    ''' </summary>
    <WebMethod(Description:="Web service method to perform ticket Court Result , that Receives RequestInfo class object who contains required information to peform Court Result on ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function ct(ByVal objRequest As CourtResultObjectRequestInfo) As CourtResultObjectResponseInfo
        Dim objResponse As New CourtResultObjectResponseInfo
        Dim objTicket As New BO_Object
        With objTicket
            ' CourtResult reads its inputs from this property, so it must be set first. Because it
            ' is outside the Try, a failure here is not converted into an error response.
            .CourtResultObjectRequestInfo = objRequest
            Try
                .CourtResult()
                ' Whatever CourtResult put in its response, including Nothing, is passed through
                ' unchanged.
                objResponse.ErrorCode = objTicket.CourtResultObjectResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.CourtResultObjectResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number reflects the caught exception and is stored as text in the string
                ' ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' Clears only the local variable; the business object is not disposed here.
        objTicket = Nothing

        ct = objResponse
    End Function

End Class

<XmlRoot("CourtResultObjectResponseInfo")> _
Public Class CourtResultObjectResponseInfo
    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Both fields start as empty strings, so a standalone instance serializes both elements rather
    ''' than omitting them.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' Absent elements leave the integers at 0, the DateTime at DateTime.MinValue and the strings as
''' Nothing; no field is validated in this class.
''' </summary>
<XmlRoot("CourtResultObjectRequestInfo")> _
Public Class CourtResultObjectRequestInfo

    Private _intTicketID As Integer
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            intAttendantID = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            strNotes = _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    Private _intStageID As Integer
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property


    ''' <summary>
    ''' Integer code passed through to CourtResult; this class gives it no meaning.
    ''' </summary>
    Private _intResultID As Integer
    <XmlElement("intResultID")> _
    Public Property intResultID() As Integer
        Get
            intResultID = _intResultID
        End Get
        Set(ByVal Value As Integer)
            _intResultID = Value
        End Set
    End Property

    ''' <summary>
    ''' nvLocaleID and nvSourceTypeDesc are plain text passed through with the request.
    ''' </summary>
    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            nvLocaleID = _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property

    Private _nvSourceTypeDesc As String
    <XmlElement("nvSourceTypeDesc")> _
    Public Property nvSourceTypeDesc() As String
        Get
            nvSourceTypeDesc = _nvSourceTypeDesc
        End Get
        Set(ByVal Value As String)
            _nvSourceTypeDesc = Value
        End Set
    End Property

End Class
