Imports System.Web.Services
Imports System.Web.Services.Protocols

''' <summary>
''' Exposes the appeal-contested action as an ASMX SOAP service, and each call creates its own
''' business object, so no state carries over between requests.
''' </summary>
<WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the functions for Appeal Contensted TMA 2004 operation.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AppealContestedTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform Appeal Contensted TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function AppealContestedTMA2004(objRequest As AppealContestedTMA2004RequestInfo) As AppealContestedTMA2004ResponseInfo
        Dim objResponse As New AppealContestedTMA2004ResponseInfo
        Dim objBO As New torriZa.BO.BO_TicketTMA2004
        With objBO
            ' The business object receives the request through this property, and its method is
            ' then called with no arguments.
            .AppealContestedTMA2004RequestInfo = objRequest
            Try
                .AppealContestedTMA2004()
                ' Only the code and message of the business object's response reach the caller.
                objResponse.ErrorCode = objBO.AppealContestedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO.AppealContestedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' On an exception, Err.Number, which Visual Basic fills from the caught exception,
                ' is converted to text for the code, and the exception message is returned in
                ' place of the business object's values.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO = Nothing
        AppealContestedTMA2004 = objResponse
    End Function
End Class
