' Holds the data of one payPCN request as plain properties, each mapped by its XmlElement string
' to an element of the same spelling; the class does no validation and derives no value. The
' values cover payment and card details; ticket, attendant, stage and event identifiers; payee and
' voucher data; an SMS option; display strings; a transaction reference and auth code; and
' operation identifiers. Thirteen string fields start as String.Empty and the rest start as
' Nothing, so what a reader sees for an absent element depends on the field.
Imports System.Xml
Imports System.Xml.Serialization

<XmlRoot("payPCNRequestInfo")> _
Public Class payPCNRequestInfo
    ''' <summary>
    ''' Serialized as xs:dateTime, where the DateTime Kind decides the suffix: a Utc value is
    ''' written with a trailing Z, a Local one with its offset, and an Unspecified one with neither.
    ''' A missing element leaves DateTime.MinValue.
    ''' </summary>
    <XmlElement("dtPaymentDate")> _
    Public Property dtPaymentDate() As DateTime
        Get
            Return _dtPaymentDate
        End Get
        Set(ByVal Value As DateTime)
            _dtPaymentDate = Value
        End Set
    End Property
    Private _dtPaymentDate As DateTime

    ''' <summary>
    ''' Locale and currency codes are free strings, with no check against any culture or currency
    ''' list.
    ''' </summary>
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
    Private _nvLocaleID As String

    <XmlElement("nvCurrencyCode")> _
    Public Property nvCurrencyCode() As String
        Get
            Return _nvCurrencyCode
        End Get
        Set(ByVal Value As String)
            _nvCurrencyCode = Value
        End Set
    End Property
    Private _nvCurrencyCode As String

    <XmlElement("nvSourceName")> _
    Public Property nvSourceName() As String
        Get
            Return _nvSourceName
        End Get
        Set(ByVal Value As String)
            _nvSourceName = Value
        End Set
    End Property
    Private _nvSourceName As String

    <XmlElement("nvUserRef")> _
    Public Property nvUserRef() As String
        Get
            Return _nvUserRef
        End Get
        Set(ByVal Value As String)
            _nvUserRef = Value
        End Set
    End Property
    Private _nvUserRef As String

    ''' <summary>
    ''' The card type arrives twice, as this string and as intCardTypeID further down; the class
    ''' keeps no link between them, so the two can disagree.
    ''' </summary>
    <XmlElement("nvCardType")> _
    Public Property nvCardType() As String
        Get
            Return _nvCardType
        End Get
        Set(ByVal Value As String)
            _nvCardType = Value
        End Set
    End Property
    Private _nvCardType As String

    ''' <summary>
    ''' Integer, so an issue number sent as "01" reads back as 1 and loses its leading zero, unlike
    ''' the start-date parts below, which are strings.
    ''' </summary>
    <XmlElement("intIssueNumber")> _
    Public Property intIssueNumber() As Integer
        Get
            Return _intIssueNumber
        End Get
        Set(ByVal Value As Integer)
            _intIssueNumber = Value
        End Set
    End Property
    Private _intIssueNumber As Integer

    ''' <summary>
    ''' Kept as a string, so a value such as "07" keeps its leading zero, and nothing limits it to a
    ''' valid year.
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
    Private _nvStartDateYear As String

    ''' <summary>
    ''' Both "3" and "03" are accepted and kept as sent, and no range of 1 to 12 is enforced here.
    ''' </summary>
    <XmlElement("nvStartDateMonth")> _
        Public Property nvStartDateMonth() As String
        Get
            Return _nvStartDateMonth
        End Get
        Set(ByVal value As String)
            _nvStartDateMonth = value
        End Set
    End Property
    Private _nvStartDateMonth As String

    ''' <summary>
    ''' An absent element and an explicit 0 look the same after reading, since both leave the
    ''' default 0.
    ''' </summary>
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    Private _intTicketID As Integer

    <XmlElement("intAttendantID")> _
        Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    Private _intAttendantID As Integer

    ''' <summary>
    ''' Separate from dtPaymentDate; the class sets neither value from the other.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property
    Private _dtEventDateTime As DateTime

    ''' <summary>
    ''' The field is _intStageId but the element is intStageID, and only the XmlElement string
    ''' matters on the wire, where matching is case-sensitive, so a sender writing intStageId would
    ''' leave this at 0.
    ''' </summary>
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property
    Private _intStageId As Integer

    ''' <summary>
    ''' Has no initializer, unlike the card strings, so it is Nothing when the element is absent.
    ''' </summary>
    <XmlElement("ntxtEventNotes")> _
        Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal value As String)
            _ntxtEventNotes = value
        End Set
    End Property
    Private _ntxtEventNotes As String

    ''' <summary>
    ''' Plain Integer with no link to the PaymentTypes enum in this class, so any value is accepted,
    ''' including ones the enum does not list.
    ''' </summary>
    <XmlElement("intPaymentTypeID")> _
        Public Property intPaymentTypeID() As Integer
        Get
            Return _intPaymentTypeID
        End Get
        Set(ByVal value As Integer)
            _intPaymentTypeID = value
        End Set
    End Property
    Private _intPaymentTypeID As Integer

    <XmlElement("nvCardNumber")> _
        Public Property nvCardNumber() As String
        Get
            Return _nvCardNumber
        End Get
        Set(ByVal value As String)
            _nvCardNumber = value
        End Set
    End Property
    ''' <summary>
    ''' The String.Empty initializer runs when XmlSerializer constructs the object, before it fills
    ''' members, so a request without this element keeps "" rather than Nothing, and serializing
    ''' writes an empty element instead of omitting it.
    ''' </summary>
    Private _nvCardNumber As String = String.Empty

    <XmlElement("nvCardExpiryMonth")> _
        Public Property nvCardExpiryMonth() As String
        Get
            Return _nvCardExpiryMonth
        End Get
        Set(ByVal value As String)
            _nvCardExpiryMonth = value
        End Set
    End Property
    Private _nvCardExpiryMonth As String = String.Empty

    <XmlElement("nvCardExpiryYear")> _
        Public Property nvCardExpiryYear() As String
        Get
            Return _nvCardExpiryYear
        End Get
        Set(ByVal value As String)
            _nvCardExpiryYear = value
        End Set
    End Property
    Private _nvCardExpiryYear As String = String.Empty

    <XmlElement("nvCardPin")> _
        Public Property nvCardPin() As String
        Get
            Return _nvCardPin
        End Get
        Set(ByVal value As String)
            _nvCardPin = value
        End Set
    End Property
    Private _nvCardPin As String = String.Empty

    <XmlElement("nvCardSecurityNumber")> _
        Public Property nvCardSecurityNumber() As String
        Get
            Return _nvCardSecurityNumber
        End Get
        Set(ByVal value As String)
            _nvCardSecurityNumber = value
        End Set
    End Property
    Private _nvCardSecurityNumber As String = String.Empty

    ''' <summary>
    ''' Integer like intPaymentTypeID, with no link to the CreditCardTypes enum in this class; the
    ''' explicit 0 initializer equals the default.
    ''' </summary>
    <XmlElement("intCardTypeID")> _
        Public Property intCardTypeID() As Integer
        Get
            Return _intCardTypeID
        End Get
        Set(ByVal value As Integer)
            _intCardTypeID = value
        End Set
    End Property
    Private _intCardTypeID As Integer = 0

    <XmlElement("nvReceiptNumber")> _
        Public Property nvReceiptNumber() As String
        Get
            Return _nvReceiptNumber
        End Get
        Set(ByVal value As String)
            _nvReceiptNumber = value
        End Set
    End Property
    Private _nvReceiptNumber As String = String.Empty

    <XmlElement("nvChequeNumber")> _
        Public Property nvChequeNumber() As String
        Get
            Return _nvChequeNumber
        End Get
        Set(ByVal value As String)
            _nvChequeNumber = value
        End Set
    End Property
    Private _nvChequeNumber As String = String.Empty

    ''' <summary>
    ''' monPaymentTotalDisplay further down is an independent string, so setting this to 12.50
    ''' leaves the display text as it was.
    ''' </summary>
    <XmlElement("monPaymentTotal")> _
        Public Property monPaymentTotal() As Decimal
        Get
            Return _monPaymentTotal
        End Get
        Set(ByVal value As Decimal)
            _monPaymentTotal = value
        End Set
    End Property
    Private _monPaymentTotal As Decimal

    ''' <summary>
    ''' Not computed from monPaymentTotal; a total of 30 and an outstanding balance of 10 are both
    ''' stored exactly as sent, with no check between them.
    ''' </summary>
    <XmlElement("monBalanceOutstanding")> _
        Public Property monBalanceOutstanding() As Decimal
        Get
            Return _monBalanceOutstanding
        End Get
        Set(ByVal value As Decimal)
            _monBalanceOutstanding = value
        End Set
    End Property
    Private _monBalanceOutstanding As Decimal

    <XmlElement("nvContactName")> _
        Public Property nvContactName() As String
        Get
            Return _nvContactName
        End Get
        Set(ByVal value As String)
            _nvContactName = value
        End Set
    End Property
    Private _nvContactName As String = String.Empty

    <XmlElement("nvPayeeName")> _
        Public Property nvPayeeName() As String
        Get
            Return _nvPayeeName
        End Get
        Set(ByVal value As String)
            _nvPayeeName = value
        End Set
    End Property
    Private _nvPayeeName As String = String.Empty


    <XmlElement("nvPayeeAddress")> _
        Public Property nvPayeeAddress() As String
        Get
            Return _nvPayeeAddress
        End Get
        Set(ByVal value As String)
            _nvPayeeAddress = value
        End Set
    End Property
    Private _nvPayeeAddress As String = String.Empty

    <XmlElement("nvVoucherSerialNo")> _
        Public Property nvVoucherSerialNo() As String
        Get
            Return _nvVoucherSerialNo
        End Get
        Set(ByVal value As String)
            _nvVoucherSerialNo = value
        End Set
    End Property
    Private _nvVoucherSerialNo As String = String.Empty

    <XmlElement("nvVoucherPinNo")> _
        Public Property nvVoucherPinNo() As String
        Get
            Return _nvVoucherPinNo
        End Get
        Set(ByVal value As String)
            _nvVoucherPinNo = value
        End Set
    End Property
    Private _nvVoucherPinNo As String = String.Empty


    ''' <summary>
    ''' The flag and nvSMSNumber are independent: True with an empty number, or a number with False,
    ''' is held as given.
    ''' </summary>
    <XmlElement("bitSMSforDriver")> _
        Public Property bitSMSforDriver() As Boolean
        Get
            Return _bitSMSforDriver
        End Get
        Set(ByVal value As Boolean)
            _bitSMSforDriver = value
        End Set
    End Property
    Private _bitSMSforDriver As Boolean

    <XmlElement("nvSMSNumber")> _
        Public Property nvSMSNumber() As String
        Get
            Return _nvSMSNumber
        End Get
        Set(ByVal value As String)
            _nvSMSNumber = value
        End Set
    End Property
    Private _nvSMSNumber As String = String.Empty

    ''' <summary>
    ''' Display fields hold text exactly as sent; the class applies no number format or culture, and
    ''' they start as Nothing.
    ''' </summary>
    <XmlElement("monPaymentTotalDisplay")> _
        Public Property monPaymentTotalDisplay() As String
        Get
            Return _monPaymentTotalDisplay
        End Get
        Set(ByVal value As String)
            _monPaymentTotalDisplay = value
        End Set
    End Property
    Private _monPaymentTotalDisplay As String

    ''' <summary>
    ''' Display text only; the class has no numeric paid-to-date member it could be checked against.
    ''' </summary>
    <XmlElement("monAmountPaidToDateDisplay")> _
        Public Property monAmountPaidToDateDisplay() As String
        Get
            Return _monAmountPaidToDateDisplay
        End Get
        Set(ByVal value As String)
            _monAmountPaidToDateDisplay = value
        End Set
    End Property
    Private _monAmountPaidToDateDisplay As String

    ''' <summary>
    ''' Not derived from monBalanceOutstanding, so the two can differ.
    ''' </summary>
    <XmlElement("monAmountOwedDisplay")> _
        Public Property monAmountOwedDisplay() As String
        Get
            Return _monAmountOwedDisplay
        End Get
        Set(ByVal value As String)

            _monAmountOwedDisplay = value
        End Set
    End Property
    Private _monAmountOwedDisplay As String

    ''' <summary>
    ''' Separate from nvCardExpiryMonth; the class copies nothing between the two.
    ''' </summary>
    <XmlElement("nvCardExpiryMonthDisplay")> _
        Public Property nvCardExpiryMonthDisplay() As String
        Get
            Return _nvCardExpiryMonthDisplay
        End Get
        Set(ByVal value As String)
            _nvCardExpiryMonthDisplay = value
        End Set
    End Property
    Private _nvCardExpiryMonthDisplay As String


    ''' <summary>
    ''' nvTransactionRef and nvAuthCode start as Nothing, so while unset they are left out of
    ''' serialized XML.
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
    Private _nvTransactionRef As String

    <XmlElement("nvAuthCode")> _
        Public Property nvAuthCode() As String
        Get
            Return _nvAuthCode
        End Get
        Set(ByVal value As String)
            _nvAuthCode = value
        End Set
    End Property
    Private _nvAuthCode As String


    <XmlElement("nvStatus")> _
        Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property
    Private _nvStatus As String

    <XmlElement("nvDesc")> _
        Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
        End Set
    End Property
    Private _nvDesc As String

    ''' <summary>
    ''' Because of the ID suffix, XML written for the intEventType element of
    ''' GenerateEventRequestInfo does not fill this property.
    ''' </summary>
    <XmlElement("intEventTypeID")> _
       Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property
    Private _intEventTypeID As Integer

    <XmlElement("intEventDescID")> _
        Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property
    Private _intEventDescID As Integer

    ''' <summary>
    ''' intNextStage and bitSaveStage are stored independently; nothing here ties the stage number
    ''' to the flag or to intStageID.
    ''' </summary>
    <XmlElement("intNextStage")> _
        Public Property intNextStage() As Integer
        Get
            Return _intNextStage
        End Get
        Set(ByVal value As Integer)
            _intNextStage = value
        End Set
    End Property
    Private _intNextStage As Integer

    <XmlElement("bitSaveStage")> _
        Public Property bitSaveStage() As Boolean
        Get
            Return _bitSaveStage
        End Get
        Set(ByVal value As Boolean)
            _bitSaveStage = value
        End Set
    End Property
    Private _bitSaveStage As Boolean

    ''' <summary>
    ''' Same element name as GenerateEventRequestInfo.bitPayment; a missing element means False.
    ''' </summary>
    <XmlElement("bitPayment")> _
        Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property

    Private _bitPayment As Boolean

    ''' <summary>
    ''' intOperationID and nvSPOperationID are separate members of different types and neither is
    ''' derived from the other, so a caller sets each one it wants sent.
    ''' </summary>
    <XmlElement("intOperationID")> _
        Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal value As Integer)
            _intOperationID = value
        End Set
    End Property
    Private _intOperationID As Integer

    <XmlElement("nvSPOperationID")> _
        Public Property nvSPOperationID() As String
        Get
            Return _nvSPOperationID
        End Get
        Set(ByVal value As String)
            _nvSPOperationID = value
        End Set
    End Property
    Private _nvSPOperationID As String
End Class
