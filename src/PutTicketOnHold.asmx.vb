' Exposes the put-on-hold action as a web method: the request goes into a BO_Ticket and its
' PutTicketOnHold method runs. The error code and message from the business object's own response
' are then copied into a new response. An exception from the action is caught and reported in that
' response through Err.Number and the exception message.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO


<WebService(Namespace:="http://www.ticketservice.example/", Description:="This web service contains the functions to put the Ticket on Hold.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class PutTicketOnHold
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Hold Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function PutTicketOnHold(ByVal objRequest As PutTicketOnHoldRequestInfo) As PutTicketOnHoldResponseInfo
        Dim objResponse As New PutTicketOnHoldResponseInfo()

        Dim objBO_Ticket As New BO_Ticket()
        With objBO_Ticket
            .PutTicketOnHoldRequestInfo = objRequest
            Try
                .PutTicketOnHold()
                objResponse.ErrorCode = objBO_Ticket.PutTicketOnHoldResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_Ticket.PutTicketOnHoldResponseInfo.ErrorMessage
            Catch ex As System.Exception
                ' Err.Number, set by Visual Basic from the caught exception, becomes text in the
                ' String ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Ticket = Nothing
        PutTicketOnHold = objResponse
    End Function
End Class
