Imports System.Web.Services
Imports System.Web.Services.Protocols

''' <summary>
''' Serves the mark-appeal-rejection-ready action as a SOAP endpoint, and the class name differs
''' from its only web method, so clients call MarkAppealRejectionReadyTMA2004.
''' </summary>
<WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to perform Mark Appeal Rejection Ready TMA 2004 action on selected ticket.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AppealRefusedTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Mark Appeal Rejection Ready TMA 2004,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function MarkAppealRejectionReadyTMA2004(ByVal objRequest As MarkAppealRejectionReadyTMA2004RequestInfo) As MarkAppealRejectionReadyTMA2004ResponseInfo

        Dim objResponse As New MarkAppealRejectionReadyTMA2004ResponseInfo
        Dim objBO As New torriZa.BO.BO_TicketTMA2004
        With objBO
            ' The business object receives the request through this property, and its method below
            ' is then called with no arguments.
            .MarkAppealRejectionReadyTMA2004RequestInfo = objRequest
            Try
                .MarkAppealRejectionReadyTMA2004()
                ' On success, the code and message come from the business object's own response
                ' object, not from this method.
                objResponse.ErrorCode = objBO.MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO.MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Any exception ends here, including one raised while reading the business
                ' object's response, and returns Err.Number as text with the exception message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO = Nothing
        MarkAppealRejectionReadyTMA2004 = objResponse
    End Function

End Class
