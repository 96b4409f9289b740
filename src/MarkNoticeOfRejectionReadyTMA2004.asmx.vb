' Exposes the Mark notice of Rejection Ready TMA 2004 ticket action as a web method. The request
' object is handed to a BO_TicketTMA2004 instance and its action method runs. The error code and
' message it leaves in its own response are then copied into a new response returned to the
' caller. Exceptions from the action are reported in that response rather than as a fault.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO
<WebService(Namespace:="http://www.ticketservice.example/", Description:="This web service contains the function to perform Mark notice of Rejection Ready TMA 2004 action on selected ticket.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class MarkNoticeOfRejectionReadyTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Mark notice of Rejection Ready TMA 2004,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function MarkNoticeOfRejectionReadyTMA2004(ByVal objRequest As MarkNoticeOfRejectionReadyTMA2004RequestInfo) As MarkNoticeOfRejectionReadyTMA2004ResponseInfo
        ' Created first so that the success path and the catch block both fill the same object.
        Dim objResponse As New MarkNoticeOfRejectionReadyTMA2004ResponseInfo()

        Dim objBOTicket As New BO_TicketTMA2004()

        With objBOTicket
            .MarkNoticeOfRejectionReadyTMA2004RequestInfo = objRequest
            Try
                .MarkNoticeOfRejectionReadyTMA2004()
                objResponse.ErrorCode = objBOTicket.MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOTicket.MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorMessage
            Catch ex As System.Exception
                ' ErrorCode is a String, so the number Visual Basic puts in Err for the caught
                ' exception is stored as text.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message


            End Try
        End With
        objBOTicket = Nothing
        MarkNoticeOfRejectionReadyTMA2004 = objResponse
    End Function
End Class
