' Exposes the Return From Stat Dec Rejected action as a web method. The request is given to a
' BO_Ticket and its ReturnFromStatDecRejected method runs. The error code and message from the
' business object's response are then copied into a new response for the caller. An exception from
' the action is caught and reported through Err.Number and the exception message instead.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO


<WebService(Namespace:="http://www.ticketservice.example/", Description:="This web service contains the functions for Return From Stat Dec Rejected operation.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ReturnFromStatDecRejected
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Return From Stat Dec Rejected action for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function ReturnFromStatDecRejected(ByVal objRequest As ReturnFromStatDecRejectedRequestInfo) As ReturnFromStatDecRejectedResponseInfo
        ' Created before the call so that the catch block has an object to fill.
        Dim objResponse As New ReturnFromStatDecRejectedResponseInfo()

        Dim objBO_Ticket As New BO_Ticket()
        With objBO_Ticket
            .ReturnFromStatDecRejectedRequestInfo = objRequest
            Try
                .ReturnFromStatDecRejected()
                objResponse.ErrorCode = objBO_Ticket.ReturnFromStatDecRejectedResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_Ticket.ReturnFromStatDecRejectedResponseInfo.ErrorMessage
            Catch ex As System.Exception
                ' The number is stored as text because ErrorCode is a String.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Ticket = Nothing
        ReturnFromStatDecRejected = objResponse
    End Function
End Class
