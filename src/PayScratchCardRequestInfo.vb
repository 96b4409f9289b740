Imports Microsoft.VisualBasic
Imports System
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Carries the inputs a scratch card payment can supply, covering card, cheque, receipt, voucher,
''' payee, SMS and gateway reference details, as XML-serializable properties whose element names
''' match the property names. XmlSerializer creates the object through the public parameterless
''' constructor and then sets only the elements present in the request, so absent elements keep
''' their field initializers. This splits the string fields into two groups. Fields initialized to
''' String.Empty come through as empty strings when omitted, while those with no initializer, from
''' _monTotalCostDisplay onward, stay Nothing. No property is validated here, and any combination of
''' values is accepted.
''' </summary>
<XmlRoot("PayScratchCardRequestInfo")> _
Public Class PayScratchCardRequestInfo

    ''' <summary>
    ''' Identifies the scratch card sale. An omitted element leaves it at 0, and this class does not
    ''' reject that value.
    ''' </summary>
    Private _intScratchCardSaleID As Int32
    <XmlElement("intScratchCardSaleID")> _
    Public Property intScratchCardSaleID() As Int32
        Get
            Return _intScratchCardSaleID
        End Get
        Set(ByVal Value As Int32)
            _intScratchCardSaleID = Value
        End Set
    End Property
    Private _intAttendantID As Int32
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Int32
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Int32)
            _intAttendantID = Value
        End Set
    End Property
    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    ''' <summary>
    ''' The field is spelled _intStageId, but the property and XML element use intStageID, and the
    ''' serialized name follows the attribute.
    ''' </summary>
    Private _intStageId As Int32
    <XmlElement("intStageID")> _
    Public Property intStageID() As Int32
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Int32)
            _intStageId = Value
        End Set
    End Property
    ''' <summary>
    ''' The event notes are named ntxtEventNotes here, while the other request classes in this
    ''' service call their notes strNotes.
    ''' </summary>
    Private _ntxtEventNotes As String
    <XmlElement("ntxtEventNotes")> _
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal Value As String)
            _ntxtEventNotes = Value
        End Set
    End Property
    ''' <summary>
    ''' A plain integer with no range check. An omitted element leaves it at 0.
    ''' </summary>
    Private _intPaymentTypeID As Int32
    <XmlElement("intPaymentTypeID")> _
    Public Property intPaymentTypeID() As Int32
        Get
            Return _intPaymentTypeID
        End Get
        Set(ByVal Value As Int32)
            _intPaymentTypeID = Value
        End Set
    End Property
    ''' <summary>
    ''' The card fields from here on default to String.Empty. A request that leaves them out still
    ''' gives later code strings that are not Nothing, and when the object is serialized they appear
    ''' as empty elements rather than being left out.
    ''' </summary>
    Private _nvCardNumber As String = String.Empty
    <XmlElement("nvCardNumber")> _
    Public Property nvCardNumber() As String
        Get
            Return _nvCardNumber
        End Get
        Set(ByVal Value As String)
            _nvCardNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Expiry month and year travel as separate strings, not as a date, so their format is whatever
    ''' the caller sends.
    ''' </summary>
    Private _nvCardExpiryMonth As String = String.Empty
    <XmlElement("nvCardExpiryMonth")> _
    Public Property nvCardExpiryMonth() As String
        Get
            Return _nvCardExpiryMonth
        End Get
        Set(ByVal Value As String)
            _nvCardExpiryMonth = Value
        End Set
    End Property
    Private _nvCardExpiryYear As String = String.Empty
    <XmlElement("nvCardExpiryYear")> _
    Public Property nvCardExpiryYear() As String
        Get
            Return _nvCardExpiryYear
        End Get
        Set(ByVal Value As String)
            _nvCardExpiryYear = Value
        End Set
    End Property
    Private _nvCardPin As String = String.Empty
    <XmlElement("nvCardPin")> _
    Public Property nvCardPin() As String
        Get
            Return _nvCardPin
        End Get
        Set(ByVal Value As String)
            _nvCardPin = Value
        End Set
    End Property
    Private _nvCardSecurityNumber As String = String.Empty
    <XmlElement("nvCardSecurityNumber")> _
    Public Property nvCardSecurityNumber() As String
        Get
            Return _nvCardSecurityNumber
        End Get
        Set(ByVal Value As String)
            _nvCardSecurityNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' The explicit 0 initializer matches the Integer default, so an omitted card type reads as 0.
    ''' </summary>
    Private _intCardTypeID As Int32 = 0
    <XmlElement("intCardTypeID")> _
    Public Property intCardTypeID() As Int32
        Get
            Return _intCardTypeID
        End Get
        Set(ByVal Value As Int32)
            _intCardTypeID = Value
        End Set
    End Property
    Private _nvReceiptNumber As String = String.Empty
    <XmlElement("nvReceiptNumber")> _
    Public Property nvReceiptNumber() As String
        Get
            Return _nvReceiptNumber
        End Get
        Set(ByVal Value As String)
            _nvReceiptNumber = Value
        End Set
    End Property
    Private _nvChequeNumber As String = String.Empty
    <XmlElement("nvChequeNumber")> _
    Public Property nvChequeNumber() As String
        Get
            Return _nvChequeNumber
        End Get
        Set(ByVal Value As String)
            _nvChequeNumber = Value
        End Set
    End Property
    Private _nvContactName As String = String.Empty
    <XmlElement("nvContactName")> _
    Public Property nvContactName() As String
        Get
            Return _nvContactName
        End Get
        Set(ByVal Value As String)
            _nvContactName = Value
        End Set
    End Property
    Private _nvPayeeName As String = String.Empty
    <XmlElement("nvPayeeName")> _
    Public Property nvPayeeName() As String
        Get
            Return _nvPayeeName
        End Get
        Set(ByVal Value As String)
            _nvPayeeName = Value
        End Set
    End Property
    Private _nvPayeeAddress As String = String.Empty
    <XmlElement("nvPayeeAddress")> _
    Public Property nvPayeeAddress() As String
        Get
            Return _nvPayeeAddress
        End Get
        Set(ByVal Value As String)
            _nvPayeeAddress = Value
        End Set
    End Property
    Private _nvVoucherSerialNo As String = String.Empty
    <XmlElement("nvVoucherSerialNo")> _
    Public Property nvVoucherSerialNo() As String
        Get
            Return _nvVoucherSerialNo
        End Get
        Set(ByVal Value As String)
            _nvVoucherSerialNo = Value
        End Set
    End Property
    Private _nvVoucherPinNo As String = String.Empty
    <XmlElement("nvVoucherPinNo")> _
    Public Property nvVoucherPinNo() As String
        Get
            Return _nvVoucherPinNo
        End Get
        Set(ByVal Value As String)
            _nvVoucherPinNo = Value
        End Set
    End Property
    ''' <summary>
    ''' bitSMSforDriver and nvSMSNumber are independent properties, and nothing here requires a
    ''' number when the flag is True.
    ''' </summary>
    Private _bitSMSforDriver As Boolean
    <XmlElement("bitSMSforDriver")> _
    Public Property bitSMSforDriver() As Boolean
        Get
            Return _bitSMSforDriver
        End Get
        Set(ByVal Value As Boolean)
            _bitSMSforDriver = Value
        End Set
    End Property
    Private _nvSMSNumber As String = String.Empty
    <XmlElement("nvSMSNumber")> _
    Public Property nvSMSNumber() As String
        Get
            Return _nvSMSNumber
        End Get
        Set(ByVal Value As String)
            _nvSMSNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' The amount is a Decimal, so XmlSerializer reads and writes it in invariant XML number form,
    ''' for example 12.50, whatever the server culture.
    ''' </summary>
    Private _monTotalCost As Decimal
    <XmlElement("monTotalCost")> _
    Public Property monTotalCost() As Decimal
        Get
            Return _monTotalCost
        End Get
        Set(ByVal value As Decimal)
            _monTotalCost = value
        End Set
    End Property
    ''' <summary>
    ''' A separate text form of the total with no initializer. Nothing ties it to monTotalCost, so
    ''' the two can disagree if a caller sets only one of them.
    ''' </summary>
    Private _monTotalCostDisplay As String

    <XmlElement("monTotalCostDisplay")> _
    Public Property monTotalCostDisplay() As String
        Get
            Return _monTotalCostDisplay
        End Get
        Set(ByVal value As String)
            _monTotalCostDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' Another string with no initializer. It stays Nothing, and is left out of serialized output,
    ''' unless a caller sets it.
    ''' </summary>
    Private _nvCardExpiryMonthDisplay As String

    <XmlElement("nvCardExpiryMonthDisplay")> _
    Public Property nvCardExpiryMonthDisplay() As String
        Get
            Return _nvCardExpiryMonthDisplay
        End Get
        Set(ByVal value As String)
            _nvCardExpiryMonthDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' The backing fields from here to _nvLocaleID are declared together with no initializers. When
    ''' their elements are omitted, the strings stay Nothing and _intIssueNumber stays 0.
    ''' </summary>
    Private _nvStartDateMonth As String

    Private _nvStartDateYear As String

    Private _intIssueNumber As Integer
    Private _nvCardType As String
    Private _nvUserRef As String
    Private _nvSourceName As String
    Private _nvCurrencyCode As String
    Private _nvAuthCode As String
    Private _nvTransactionRef As String
    Private _nvLocaleID As String

    <XmlElement("nvCurrencyCode")> _
    Public Property nvCurrencyCode() As String
        Get
            Return _nvCurrencyCode
        End Get
        Set(ByVal value As String)
            _nvCurrencyCode = value
        End Set
    End Property
    <XmlElement("nvSourceName")> _
    Public Property nvSourceName() As String
        Get
            Return _nvSourceName
        End Get
        Set(ByVal value As String)
            _nvSourceName = value
        End Set
    End Property
    <XmlElement("nvUserRef")> _
    Public Property nvUserRef() As String
        Get
            Return _nvUserRef
        End Get
        Set(ByVal value As String)
            _nvUserRef = value
        End Set
    End Property
    <XmlElement("nvCardType")> _
    Public Property nvCardType() As String
        Get
            Return _nvCardType
        End Get
        Set(ByVal value As String)
            _nvCardType = value
        End Set
    End Property
    ''' <summary>
    ''' This attribute relies on implicit line continuation instead of the underscore used
    ''' elsewhere, and both forms attach the attribute to the property below.
    ''' </summary>
    <XmlElement("intIssueNumber")>
    Public Property intIssueNumber() As Integer
        Get
            Return _intIssueNumber
        End Get
        Set(ByVal value As Integer)
            _intIssueNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Like the expiry fields, the start date month and year are separate strings with no format
    ''' check.
    ''' </summary>
    <XmlElement("nvStartDateYear")> _
    Public Property nvStartDateYear() As String
        Get
            Return _nvStartDateYear
        End Get
        Set(ByVal value As String)
            _nvStartDateYear = value
        End Set
    End Property
    <XmlElement("nvStartDateMonth")> _
    Public Property nvStartDateMonth() As String
        Get
            Return _nvStartDateMonth
        End Get
        Set(ByVal value As String)
            _nvStartDateMonth = value
        End Set
    End Property
    ''' <summary>
    ''' nvTransactionRef and nvAuthCode are ordinary settable inputs, and this class does not fill
    ''' them itself.
    ''' </summary>
    <XmlElement("nvTransactionRef")> _
    Public Property nvTransactionRef() As String
        Get
            Return _nvTransactionRef
        End Get
        Set(ByVal value As String)
            _nvTransactionRef = value
        End Set
    End Property
    <XmlElement("nvAuthCode")> _
    Public Property nvAuthCode() As String
        Get
            Return _nvAuthCode
        End Get
        Set(ByVal value As String)
            _nvAuthCode = value
        End Set
    End Property
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property
    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor. Apart from the field initializers
    ''' above, it sets nothing.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
