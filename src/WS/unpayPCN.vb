' Runs the UnPay PCN action through a BO_Ticket business object that is disposed after each call.
' The request is assigned before the action runs, and only the business response's error code and
' message are copied back. An exception from the action becomes an error response instead.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace WS
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the UnPay PCN action.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class UnpayPCN
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the UnPay PCN action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function unPayPCN(ByVal objRequest As torriZa.unPayPCNRequestInfo) As torriZa.unPayPCNResponseInfo
        Dim objResponse As New unPayPCNResponseInfo()
        Using objBOTicket As New torriZa.BO.BO_Ticket()
            With objBOTicket
                .unPayPCNRequestInfo = objRequest
                Try
                    .unPayPCN()

                    objResponse.ErrorCode = objBOTicket.unPayPCNResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objBOTicket.unPayPCNResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' The integer error number is stored as text in ErrorCode, and the exception
                    ' message becomes ErrorMessage.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With

        End Using

        Return objResponse
    End Function
End Class


End Namespace
