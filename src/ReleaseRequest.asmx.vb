Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols
<System.Web.Services.WebService(Namespace:="http://torriZa.Welsanex.ie/", Description:="This web service contains the function to notify payments.")> _
Public Class ReleaseRequest
    Inherits System.Web.Services.WebService

#Region " Web Services Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

        'Add your own initialization code after the InitializeComponent() call

    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    'The Dispose method is used to clean up unmanaged system resources;
    'it is called by the .NET Framework and should not be called by your code.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'Do not call this method from your code; allow the .NET Framework
        '  to call it through the Component Designer.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    <WebMethod(Description:="Receives a Credit Card Payment request and returns confirmation.")> _
    Public Function CardPaymentRelease(ByVal objRequest As CardPaymentReleaseRequest) As PaymentAcknowledgementResponse
        Dim response As New PaymentAcknowledgementResponse
        Dim mymonPayment As New torriZa.BO.BO_Ticket
        Try
            'Check to see if the request is already paid for.
            If mymonPayment.checkWebPaymentReceived(objRequest.TicketNumber, objRequest.AuthCode) Then
                Dim objTicketDetails As payPCNRequestInfo = mymonPayment.getTicketDetailsForIVR(objRequest.TicketNumber)
                Dim monTicketBalance As Decimal = 0
                Dim dtTimeEventReceived As New Date
                Dim strPaymentCurrency As String
                With objTicketDetails
                    monTicketBalance = CDec(.monPaymentTotalDisplay)
                    dtTimeEventReceived = .dtEventDateTime
                    strPaymentCurrency = .nvCurrencyCode
                    .monPaymentTotal = Decimal.Parse(objRequest.Amount)
                    .monAmountPaidToDateDisplay = Convert.ToDouble(.monPaymentTotal) + CDbl(.monAmountPaidToDateDisplay)
                    .monPaymentTotalDisplay = .monPaymentTotal
                    .monAmountOwedDisplay = .monBalanceOutstanding
                    .ntxtEventNotes = "Web Payment using a Credit Card."
                    .nvAuthCode = objRequest.AuthCode
                    .nvDesc = "Web Payment"
                    If objRequest.MobileNumber IsNot Nothing AndAlso objRequest.MobileNumber.Length > 2 Then
                        .nvSMSNumber = objRequest.MobileNumber
                        .bitSMSforDriver = True
                    Else
                        .bitSMSforDriver = False
                    End If

                    .bitPayment = True
                    .dtEventDateTime = Now
                    .dtPaymentDate = .dtEventDateTime
                    .intOperationID = 10
                    .intEventDescID = 1
                    .intEventTypeID = 8
                    .nvStatus = "Open"
                    .intNextStage = 0
                End With

                mymonPayment.payPCNRequestInfo = objTicketDetails
                mymonPayment.payPCN()
                If mymonPayment.payPCNResponseInfo.ErrorCode = "000" Then
                    response.PaidStatus = "OK"
                    'We need to check if the amount paid is equal what is owed. when a web payment is being done, we are then emphasisng 
                    'on card and not ticket. This is because, we are using card balance rather than ticket balance. If there is a change
                    'on the ticket balance from when the transaction was being carried out to the time the transactio completes, the paid
                    'may not be made, hence the balance remains either positive or negative. Therefore, we need to check, if a charge has
                    'occured and made payment as overpaid pcn when the customer actually paid the outstanding figure on the system and in 
                    'to torriZa. it can be over paid as at the precise time the payment process started. Therefore, i check if the difference 
                    'between the transaction start time and current time is less than 15 minutes, if true, then automatically adjust for
                    'ticket balance un underpaid ticket.Otherwise - do nothing
                    If Not (objTicketDetails.monBalanceOutstanding = monTicketBalance) And dtTimeEventReceived.AddMinutes(15) > Now Then
                        Try
                            Dim objadjustBalance As New AdjustBalanceRequestInfo
                            With objadjustBalance
                                .intAttendantId = objTicketDetails.intAttendantID
                                .bitSaveStageID = False
                                .dtEventDateTime = Now
                                .intEventDescID = 58
                                .intEventTypeID = 3
                                .intNextStageID = 0
                                .intReasonID = 0
                                .intStageID = objTicketDetails.intStageID
                                .intTicketID = objTicketDetails.intTicketID
                                .monAdditionalAmount = 0.0
                                .monAdjustAmount = ((objTicketDetails.monBalanceOutstanding - objTicketDetails.monPaymentTotal) * -1)
                                .monBalanceOutstanding = 0.0
                                .monTotalPaidToDate = CDec(objTicketDetails.monAmountPaidToDateDisplay)
                                .nvAdditionalEvent = "Closed"
                                .nvDesc = "Balance Adjustment on Web Payment"
                                .nvStatus = "Open"
                                .strNotes = "Adjust balance after Web Payment to cancel a charge change which occurred during the transaction."

                            End With
                            mymonPayment.AdjustBalanceRequestInfo = objadjustBalance
                            mymonPayment.AdjustBalance()
                        Catch ex As Exception
                            System.Diagnostics.Trace.TraceError("Balance adjustment after web payment failed for ticket " & objRequest.TicketNumber & ": " & ex.ToString())
                        End Try
                    End If
                Else
                    response.PaidStatus = "FAIL"
                End If
            Else
                response.PaidStatus = "OK"
            End If
        Catch ex As Exception
            response.PaidStatus = "FAIL"
        End Try
        mymonPayment = Nothing
        Return response
    End Function

End Class
