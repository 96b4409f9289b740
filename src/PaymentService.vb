'PayScratchCardPermitRequestInfo Class
'Please use this class to accept information about the Scratch Card Permit payment
<System.Xml.Serialization.XmlRoot("PayScratchCardPermitRequestInfo")>
Public Class PayScratchCardPermitRequestInfo

    ''' <summary>
    ''' This constructor runs before XmlSerializer assigns any element, so these thirteen strings
    ''' read as String.Empty rather than Nothing when the request omits them. Other string fields,
    ''' such as ntxtEventNotes, nvCurrencyCode or nvAuthCode, get no initializer and stay Nothing.
    ''' </summary>
    Public Sub New()

        _nvCardNumber = String.Empty
        _nvCardExpiryMonth = String.Empty
        _nvCardExpiryYear = String.Empty
        _nvCardPin = String.Empty
        _nvCardSecurityNumber = String.Empty
        _nvReceiptNumber = String.Empty
        _nvChequeNumber = String.Empty
        _nvContactName = String.Empty
        _nvPayeeName = String.Empty
        _nvPayeeAddress = String.Empty
        _nvVoucherSerialNo = String.Empty
        _nvVoucherPinNo = String.Empty
        _nvSMSNumber = String.Empty
        ' Integer already defaults to 0, so this line only makes the unset card type explicit
        ' alongside the card strings above.
        _intCardTypeID = 0
    End Sub

    <System.Xml.Serialization.XmlElement("intScratchCardSaleID")>
    Public Property intScratchCardSaleID() As Integer
        Get
            Return _intScratchCardSaleID
        End Get
        Set(ByVal value As Integer)
            _intScratchCardSaleID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As System.DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As System.DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter use _intStageId while the property is named intStageID. VB identifiers
    ''' are case-insensitive, so both refer to the single field declared below.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ntxtEventNotes")>
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal value As String)
            _ntxtEventNotes = value
        End Set
    End Property

    ''' <summary>
    ''' Card, cheque, receipt and voucher fields all sit on this one type, and nothing here requires
    ''' any group to be filled. Any field a caller leaves out keeps its constructor or type default.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intPaymentTypeID")>
    Public Property intPaymentTypeID() As Integer
        Get
            Return _intPaymentTypeID
        End Get
        Set(ByVal value As Integer)
            _intPaymentTypeID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCardNumber")>
    Public Property nvCardNumber() As String
        Get
            Return _nvCardNumber
        End Get
        Set(ByVal value As String)
            _nvCardNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Expiry month and year are kept as strings, so a leading zero such as 05 survives the round
    ''' trip unchanged. This class does not check their range.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("nvCardExpiryMonth")>
    Public Property nvCardExpiryMonth() As String
        Get
            Return _nvCardExpiryMonth
        End Get
        Set(ByVal value As String)
            _nvCardExpiryMonth = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCardExpiryYear")>
    Public Property nvCardExpiryYear() As String
        Get
            Return _nvCardExpiryYear
        End Get
        Set(ByVal value As String)
            _nvCardExpiryYear = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCardPin")>
    Public Property nvCardPin() As String
        Get
            Return _nvCardPin
        End Get
        Set(ByVal value As String)
            _nvCardPin = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCardSecurityNumber")>
    Public Property nvCardSecurityNumber() As String
        Get
            Return _nvCardSecurityNumber
        End Get
        Set(ByVal value As String)
            _nvCardSecurityNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intCardTypeID")>
    Public Property intCardTypeID() As Integer
        Get
            Return _intCardTypeID
        End Get
        Set(ByVal value As Integer)
            _intCardTypeID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvReceiptNumber")>
    Public Property nvReceiptNumber() As String
        Get
            Return _nvReceiptNumber
        End Get
        Set(ByVal value As String)
            _nvReceiptNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvChequeNumber")>
    Public Property nvChequeNumber() As String
        Get
            Return _nvChequeNumber
        End Get
        Set(ByVal value As String)
            _nvChequeNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvContactName")>
    Public Property nvContactName() As String
        Get
            Return _nvContactName
        End Get
        Set(ByVal value As String)
            _nvContactName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvPayeeName")>
    Public Property nvPayeeName() As String
        Get
            Return _nvPayeeName
        End Get
        Set(ByVal value As String)
            _nvPayeeName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvPayeeAddress")>
    Public Property nvPayeeAddress() As String
        Get
            Return _nvPayeeAddress
        End Get
        Set(ByVal value As String)
            _nvPayeeAddress = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvVoucherSerialNo")>
    Public Property nvVoucherSerialNo() As String
        Get
            Return _nvVoucherSerialNo
        End Get
        Set(ByVal value As String)
            _nvVoucherSerialNo = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvVoucherPinNo")>
    Public Property nvVoucherPinNo() As String
        Get
            Return _nvVoucherPinNo
        End Get
        Set(ByVal value As String)
            _nvVoucherPinNo = value
        End Set
    End Property

    ''' <summary>
    ''' The flag and the number are independent. bitSMSforDriver defaults to False and nvSMSNumber
    ''' to String.Empty, so a true flag with an empty number is representable.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("bitSMSforDriver")>
    Public Property bitSMSforDriver() As Boolean
        Get
            Return _bitSMSforDriver
        End Get
        Set(ByVal value As Boolean)
            _bitSMSforDriver = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvSMSNumber")>
    Public Property nvSMSNumber() As String
        Get
            Return _nvSMSNumber
        End Get
        Set(ByVal value As String)
            _nvSMSNumber = value
        End Set
    End Property

    ''' <summary>
    ''' monTotalCost is a Decimal that defaults to 0 when absent, which keeps currency amounts
    ''' exact. monTotalCostDisplay below is a separate string that is not computed from it here, so
    ''' each holds whatever the caller sends.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("monTotalCost")>
    Public Property monTotalCost() As Decimal
        Get
            Return _monTotalCost
        End Get
        Set(ByVal value As Decimal)
            _monTotalCost = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("monTotalCostDisplay")>
    Public Property monTotalCostDisplay() As String
        Get
            Return _monTotalCostDisplay
        End Get
        Set(ByVal value As String)
            _monTotalCostDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' This display string is kept alongside the raw nvCardExpiryMonth with no link between them in
    ''' this class. It has no initializer, so it is Nothing when omitted.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("nvCardExpiryMonthDisplay")>
    Public Property nvCardExpiryMonthDisplay() As String
        Get
            Return _nvCardExpiryMonthDisplay
        End Get
        Set(ByVal value As String)
            _nvCardExpiryMonthDisplay = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCurrencyCode")>
    Public Property nvCurrencyCode() As String
        Get
            Return _nvCurrencyCode
        End Get
        Set(ByVal value As String)
            _nvCurrencyCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvSourceName")>
    Public Property nvSourceName() As String
        Get
            Return _nvSourceName
        End Get
        Set(ByVal value As String)
            _nvSourceName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvUserRef")>
    Public Property nvUserRef() As String
        Get
            Return _nvUserRef
        End Get
        Set(ByVal value As String)
            _nvUserRef = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvCardType")>
    Public Property nvCardType() As String
        Get
            Return _nvCardType
        End Get
        Set(ByVal value As String)
            _nvCardType = value
        End Set
    End Property

    ''' <summary>
    ''' This is an Integer, so an omitted issue number reads as 0. The start date year and month
    ''' below are strings with no initializer and stay Nothing when absent.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intIssueNumber")>
    Public Property intIssueNumber() As Integer
        Get
            Return _intIssueNumber
        End Get
        Set(ByVal value As Integer)
            _intIssueNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvStartDateYear")>
    Public Property nvStartDateYear() As String
        Get
            Return _nvStartDateYear
        End Get
        Set(ByVal value As String)
            _nvStartDateYear = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvStartDateMonth")>
    Public Property nvStartDateMonth() As String
        Get
            Return _nvStartDateMonth
        End Get
        Set(ByVal value As String)
            _nvStartDateMonth = value
        End Set
    End Property

    ''' <summary>
    ''' The transaction reference and auth code have no initializer, so they remain Nothing until a
    ''' caller or other code assigns them.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("nvTransactionRef")>
    Public Property nvTransactionRef() As String
        Get
            Return _nvTransactionRef
        End Get
        Set(ByVal value As String)
            _nvTransactionRef = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvAuthCode")>
    Public Property nvAuthCode() As String
        Get
            Return _nvAuthCode
        End Get
        Set(ByVal value As String)
            _nvAuthCode = value
        End Set
    End Property

    ''' <summary>
    ''' These are the backing fields. Their order differs from the properties and has no effect on
    ''' the XML, which XmlSerializer builds from the public properties.
    ''' </summary>
    Private _intScratchCardSaleID As Integer
    Private _intAttendantID As Integer
    Private _dtEventDateTime As System.DateTime
    Private _ntxtEventNotes As String
    Private _intStageId As Integer
    Private _intPaymentTypeID As Integer
    Private _nvCardNumber As String
    Private _nvCardExpiryMonth As String
    Private _nvCardExpiryYear As String
    Private _nvCardPin As String
    Private _nvCardSecurityNumber As String
    Private _intCardTypeID As Integer
    Private _nvReceiptNumber As String
    Private _nvChequeNumber As String
    Private _nvContactName As String
    Private _nvPayeeName As String
    Private _nvPayeeAddress As String
    Private _nvVoucherSerialNo As String
    Private _nvVoucherPinNo As String
    Private _bitSMSforDriver As Boolean
    Private _nvSMSNumber As String
    Private _monTotalCost As Decimal
    Private _monTotalCostDisplay As String
    Private _nvCardExpiryMonthDisplay As String
    Private _nvStartDateMonth As String
    Private _nvStartDateYear As String
    Private _intIssueNumber As Integer
    Private _nvCardType As String
    Private _nvUserRef As String
    Private _nvSourceName As String
    Private _nvCurrencyCode As String
    Private _nvAuthCode As String
    Private _nvTransactionRef As String
End Class

'PayScratchCardPermitResponseInfo Class
'Please use this class to return information.
'This class is used by PayScratchCardPermit Method.
<System.Xml.Serialization.XmlRoot("PayScratchCardPermitResponseInfo")>
Public Class PayScratchCardPermitResponseInfo

    ''' <summary>
    ''' Unlike the other response classes here, this one has no constructor. Both properties
    ''' therefore start as Nothing, and XmlSerializer omits their elements until a value is
    ''' assigned.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' These fields are reached only through the properties above. The implicit parameterless
    ''' constructor is what XmlSerializer uses to create the type.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String
End Class
