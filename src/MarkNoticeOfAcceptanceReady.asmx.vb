' Exposes a SOAP operation that passes a notice-of-acceptance request to the ticket business
' object and returns its outcome. The request is set on a new BO_Ticket,
' MarkNoticeOfAcceptanceReady runs, and the error code and message from that object's response are
' copied into a fresh response. An exception is caught and turned into the same two fields.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services.WebService
Imports System.Web.Services.WebServiceBinding

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<WebService(Namespace:="http://www.enforcement.example/", Description:="This web service contains the function to perform Mark notice of acceptacne action on selected ticket.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class MarkNoticeOfAcceptanceReady
    Inherits WebService
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Mark notice of acceptance,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function NoticeOfacceptance(ByVal objRequest As MarkNoticeOfAcceptanceReadyRequestInfo) As MarkNoticeOfAcceptanceReadyResponseInfo
        Dim objResponse As New MarkNoticeOfAcceptanceReadyResponseInfo
        ' A business object is created per call. An exception thrown by its constructor occurs
        ' outside the Try, so it is not caught here.
        With New torriZa.BO.BO_Ticket
            .MarkNoticeOfAcceptanceReadyRequestInfo = objRequest
            Try
                .MarkNoticeOfAcceptanceReady()
                objResponse.ErrorCode = .MarkNoticeOfAcceptanceReadyResponseInfo.ErrorCode
                objResponse.ErrorMessage = .MarkNoticeOfAcceptanceReadyResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The numeric Err.Number is converted to text for the string ErrorCode, and
                ' ex.Message becomes the message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function
End Class
