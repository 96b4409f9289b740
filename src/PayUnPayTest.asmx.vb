Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services
Imports System.Web.Services.Protocols

''' <summary>
''' Test service made of thin wrappers. Each method copies its parameters into a request object,
''' calls the matching method on CPMStoADPWebService or CPMStoADPWebService2, and returns that
''' response unchanged. No method catches exceptions, so any failure surfaces as a SOAP fault.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class PayUnPayTest
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Function PayCPMSTicketTest(ByVal ticketNumber As String, ByVal amount As Decimal, ByVal paymentDate As Date, ByVal receiptNumber As String, ByVal paymentIdentifier As String) As PayCPMSTicketResponse
        Dim obj As New CPMStoADPWebService
        Dim request As New PayCPMSTicketRequest
        request.TicketNumber = ticketNumber
        ' PaidAmount is a Double, so the Decimal amount is converted. Double holds most decimal
        ' fractions only approximately; for example, 0.1 becomes the nearest binary value, so the
        ' exact Decimal is not preserved.
        request.PaidAmount = Convert.ToDouble(amount)
        request.PaymentDate = paymentDate
        request.ReceiptNumber = receiptNumber
        request.PaymentIdentifier = paymentIdentifier
        Return obj.PayCPMSTicket(request)
    End Function
    <WebMethod()> _
    Function UnPayCPMSTicketTest(ByVal ticketNumber As String, ByVal amount As Decimal, ByVal paymentDate As Date, ByVal receiptNumber As String, ByVal paymentIdentifier As String) As UnPayCPMSTicketResponse
        ' Uses the same parameter mapping as PayCPMSTicketTest, but sends the request to
        ' UnPayCPMSTicket.
        Dim obj As New CPMStoADPWebService

        Dim request As New UnPayCPMSTicketRequest
        request.TicketNumber = ticketNumber
        request.PaidAmount = Convert.ToDouble(amount)
        request.PaymentDate = paymentDate
        request.ReceiptNumber = receiptNumber
        request.PaymentIdentifier = paymentIdentifier

        Dim response As UnPayCPMSTicketResponse
        response = obj.UnPayCPMSTicket(request)

        Return response
    End Function

    <WebMethod()> _
     Function GetPVTStatusTest(ByVal ticketNumber As String) As GetPVTStatusResponse
        ' Only the ticket number is set, so every other field of the request keeps its default
        ' value.
        Dim obj As New CPMStoADPWebService
        Dim request As New GetPVTStatusRequest

        request.TicketNumber = ticketNumber

        Dim response As GetPVTStatusResponse
        response = obj.GetPVTStatus(request)

        Return response
    End Function


    ''' <summary>
    ''' This second pay variant also sets KioskID and KioskPayDateTime. The kiosk time is passed on
    ''' as raw text and is not parsed or checked here.
    ''' </summary>
    <WebMethod()> _
     Function PayCPMSTicketTest2(ByVal ticketNumber As String, ByVal amount As Decimal, ByVal paymentDate As Date, ByVal receiptNumber As String, ByVal paymentIdentifier As String, ByVal kioskID As String, ByVal kioskPayDateTime As String) As PayCPMSTicketResponse
        Dim obj As New CPMStoADPWebService2
        Dim request As New PayCPMSTicketRequest
        request.TicketNumber = ticketNumber
        request.PaidAmount = Convert.ToDouble(amount)
        request.PaymentDate = paymentDate
        request.ReceiptNumber = receiptNumber
        request.PaymentIdentifier = paymentIdentifier
        request.KioskID = kioskID
        request.KioskPayDateTime = kioskPayDateTime

        Dim response As PayCPMSTicketResponse
        response = obj.PayCPMSTicket2(request)

        Return response
    End Function

    <WebMethod()> _
   Function UnPayCPMSTicketTest2(ByVal ticketNumber As String, ByVal amount As Decimal, ByVal paymentDate As Date, ByVal receiptNumber As String, ByVal paymentIdentifier As String) As UnPayCPMSTicketResponse
        ' Unlike PayCPMSTicketTest2, this variant sets no kiosk fields, so they keep their
        ' defaults in the request.
        Dim obj As New CPMStoADPWebService2

        Dim request As New UnPayCPMSTicketRequest
        request.TicketNumber = ticketNumber
        request.PaidAmount = Convert.ToDouble(amount)
        request.PaymentDate = paymentDate
        request.ReceiptNumber = receiptNumber
        request.PaymentIdentifier = paymentIdentifier

        Dim response As UnPayCPMSTicketResponse
        response = obj.UnPayCPMSTicket2(request)

        Return response
    End Function


End Class
