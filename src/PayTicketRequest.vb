' Serializable payment request for a ticket, carrying the ticket number, amount, payment time,
' receipt number and payment identifier. It has no XmlRoot, so its root element takes the class
' name.
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

Public Class PayTicketRequest
    <XmlElement("ticketNumber")>
    Public Property TicketNumber As String

    <XmlElement("paidAmount")>
    Public Property PaidAmount As Double

    ''' <summary>
    ''' The property is named PaymentDate but is serialized as paymentDateTime, and it keeps the
    ''' time of day as well as the date.
    ''' </summary>
    <XmlElement("paymentDateTime")>
    Public Property PaymentDate As DateTime

    <XmlElement("receiptNumber")>
    Public Property ReceiptNumber As String

    <XmlElement("paymentIdentifier")>
    Public Property PaymentIdentifier As String


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds a payment request by copying the five matching fields from a PayCPMSTicketRequest one
    ''' by one.
    ''' </summary>
    Public Sub New(request As PayCPMSTicketRequest)
        TicketNumber = request.TicketNumber
        PaidAmount = request.PaidAmount
        PaymentDate = request.PaymentDate
        ReceiptNumber = request.ReceiptNumber
        PaymentIdentifier = request.PaymentIdentifier
    End Sub
End Class
