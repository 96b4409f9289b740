Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports torriZa.BO


''' <summary>
''' Exposes one SOAP operation that marks a ticket appeal as acceptance-ready under TMA 2004. It
''' hands the caller's request object to a new BO_TicketTMA2004, runs that object's action, and
''' copies the object's error code and message into a fresh response. An exception thrown by the
''' action is turned into an error code and message in the response, so the failure reaches the
''' caller as data rather than as a SOAP fault.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.Web.Services.WebServiceAttribute(Namespace:="http://www.parkingservice.example/", Description:="This web service contains the function to perform Mark Appeal Acceptance Ready TMA 2004 action on selected ticket.")> _
Public Class AppealAllowedTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Mark Appeal Acceptance Ready TMA 2004,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function MarkAppealAcceptanceReadyTMA2004(ByVal objRequest As MarkAppealAcceptanceReadyTMA2004RequestInfo) As MarkAppealAcceptanceReadyTMA2004ResponseInfo
        Dim objResponse As New MarkAppealAcceptanceReadyTMA2004ResponseInfo()
        Dim objBO_TicketTMA2004 As New BO_TicketTMA2004

        With objBO_TicketTMA2004
            .MarkAppealAcceptanceReadyTMA2004RequestInfo = objRequest

            Try
                .MarkAppealAcceptanceReadyTMA2004()
                objResponse.ErrorCode = objBO_TicketTMA2004.MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_TicketTMA2004.MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The Visual Basic runtime sets Err.Number from the caught exception, and the
                ' number is converted to a string for ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO_TicketTMA2004 = Nothing
        Return objResponse
    End Function
End Class
