' Exposes a SOAP operation that passes a caller's appeal-rejection request to the ticket business
' object and reports the outcome as an error code and message. The request is set on a new
' BO_Ticket, its MarkAppealRejectionReady method runs, and only the two error fields of that
' object's response are copied into a fresh response for the caller.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services.WebService
Imports System.Web.Services.WebServiceBinding

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<WebService(Namespace:="http://www.enforcement.example/", Description:="This web service contains the function to perform Mark Appeal Rejection action on selected ticket.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class AppealRefused
    Inherits WebService
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Mark Appeal Rejection Ready,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function MarkAppealRejectionReady(ByVal objRequest As MarkAppealRejectionReadyRequestInfo) As MarkAppealRejectionReadyResponseInfo
        Dim objResponse As New MarkAppealRejectionReadyResponseInfo
        ' A new business object is built for every call, so nothing carries over between requests.
        With New torriZa.BO.BO_Ticket
            .MarkAppealRejectionReadyRequestInfo = objRequest
            Try
                .MarkAppealRejectionReady()
                objResponse.ErrorCode = .MarkAppealRejectionReadyResponseInfo.ErrorCode
                objResponse.ErrorMessage = .MarkAppealRejectionReadyResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is numeric but ErrorCode is a string, so a number such as 13 is
                ' stored as the text "13".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function
End Class
