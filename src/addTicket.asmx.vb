' Exposes a SOAP web method that adds a new ticket. The caller's addTicketRequestInfo is given to
' torriZa.BO.BO_Ticket, which runs addPCN and fills in its own response object. The new ticket ID
' and any error code and message are then copied into the outgoing addTicketResponseInfo. If
' addPCN or the copying throws, the response instead carries Err.Number and the exception message.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.parkingservice.example/", Description:="This web service contains the function to add new Ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AddTicket
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to add new ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function addTicket(objRequest As addTicketRequestInfo) As addTicketResponseInfo
        Dim objResponse As New addTicketResponseInfo
        With New torriZa.BO.BO_Ticket
            .addRequestInfo = objRequest
            Try
                .addPCN()
                ' The ID is copied only when addPCN returns normally; after an exception the
                ' response keeps the 0 set by its constructor.
                objResponse.intTicketId = .addResponseInfo.intTicketId
                objResponse.ErrorCode = .addResponseInfo.ErrorCode
                objResponse.ErrorMessage = .addResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The numeric Err.Number is stored as text in the string ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function

End Class
