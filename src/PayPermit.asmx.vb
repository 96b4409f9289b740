Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebServiceAttribute(Namespace:="http://www.ticketing.example/", Description:="This web service contains the functions to perform the Pay Permit action.")> _
Public Class PayPermit
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Creates a permit business object inside Using, passes it the request, runs the payment, and
    ''' copies the object's error code and message into a reply owned by this method. The Using
    ''' block disposes the business object on every path, including after an exception.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Pay Permit action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function payPermit(ByVal objRequest As payPermitRequestInfo) As payPermitResponseInfo
        Dim objResponse As New payPermitResponseInfo
        ' Using requires BO_Permit to implement IDisposable. Dispose runs when End Using is
        ' reached, after the reply has been filled, so the returned object is not read after
        ' disposal.
        Using objBO_PCN As New torriZa.BO.BO_Permit()
            ' The request is assigned outside Try, so an exception here is not turned into an
            ' ErrorCode. Using still disposes the object before that exception propagates.
            objBO_PCN.payPermitRequestInfo = objRequest
            Try
                objBO_PCN.payPermit()
                ' Only ErrorCode and ErrorMessage are returned. No other value held by the
                ' business object's response reaches the caller.
                objResponse.ErrorCode = objBO_PCN.payPermitResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_PCN.payPermitResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is converted to a string implicitly, so error 13 is sent as "13". The
                ' catch runs inside Using, so disposal follows it.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End Using
        ' Returned after Using has ended. objResponse is a separate object that the disposal does
        ' not touch.
        Return objResponse
    End Function
End Class

''' <summary>
''' Holds every input for one payment: permit and attendant identifiers, event data, payment-method
''' details (card, cheque, voucher, receipt), amounts with display strings, and stage flags. Nothing
''' in this class checks that the fields needed for the chosen payment type are filled.
''' </summary>
<Serialization.XmlRoot("payPermitRequestInfo")> _
Public Class payPermitRequestInfo
    Private _intPermitID As Integer
    Private _intAttendantID As Integer
    Private _dtEventDateTime As DateTime
    Private _ntxtEventNotes As String
    Private _intStageId As Integer
    Private _intPaymentTypeID As Integer
    ''' <summary>
    ''' The card, receipt, cheque, contact, payee, voucher and SMS strings start as String.Empty.
    ''' Field initializers run in the constructor that XmlSerializer calls, so a request that omits
    ''' them yields "" rather than Nothing.
    ''' </summary>
    Private _nvCardNumber As String = String.Empty
    Private _nvCardExpiryMonth As String = String.Empty
    Private _nvCardExpiryYear As String = String.Empty
    Private _nvCardPin As String = String.Empty
    Private _nvCardSecurityNumber As String = String.Empty
    ''' <summary>
    ''' An explicit 0 equals the Integer default, so an omitted intCardTypeID reads as 0 either way.
    ''' </summary>
    Private _intCardTypeID As Integer = 0
    Private _nvReceiptNumber As String = String.Empty
    Private _nvChequeNumber As String = String.Empty
    Private _nvContactName As String = String.Empty
    Private _nvPayeeName As String = String.Empty
    Private _nvPayeeAddress As String = String.Empty
    Private _nvVoucherSerialNo As String = String.Empty
    Private _nvVoucherPinNo As String = String.Empty
    ''' <summary>
    ''' Defaults to False when omitted. nvSMSNumber starts as String.Empty whatever this flag holds.
    ''' </summary>
    Private _bitSMSforDriver As Boolean
    Private _nvSMSNumber As String = String.Empty
    ''' <summary>
    ''' Strings from here down have no initializer, so an omitted element leaves Nothing, unlike the
    ''' String.Empty fields above.
    ''' </summary>
    Private _monPermitChargeAmountDueDisplay As String
    ''' <summary>
    ''' Amounts come in pairs of a Decimal and a display String. Nothing in this class derives one
    ''' from the other, so whatever a caller sends for monPermitCost and monPermitCostDisplay passes
    ''' on unchanged, even if the two disagree.
    ''' </summary>
    Private _monPermitCost As Decimal
    Private _monPermitCostDisplay As String
    Private _monAddressLevy As Decimal
    Private _monAddressLevyDisplay As String
    ''' <summary>
    ''' The total is not computed from cost plus levy here. If a caller sends a cost of 10 and a
    ''' levy of 2.50, monPermitTotal holds whatever the caller sent, not necessarily 12.50.
    ''' </summary>
    Private _monPermitTotal As Decimal
    Private _monPermitTotalDisplay As String
    Private _nvCardExpiryMonthDisplay As String
    Private _nvStartDateMonth As String
    Private _nvStartDateYear As String
    Private _intIssueNumber As Integer
    Private _nvCardType As String
    Private _nvUserRef As String
    Private _nvSourceName As String
    Private _nvCurrencyCode As String
    ''' <summary>
    ''' An explicit False equals the Boolean default, so an omitted isAddressLevyUpdated reads False
    ''' either way.
    ''' </summary>
    Private _isAddressLevyUpdated As Boolean = False
    Private _nvAuthCode As String
    Private _nvTransactionRef As String
    Private _nvStatus As String
    Private _nvDesc As String
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _bitPermitCharge As Boolean
    Private _bitPayment As Boolean
    Private _intNextStage As Integer
    Private _bitSaveStage As Boolean
    Private _intReasonID As Integer
    Private _nvLocaleID As String
    ''' <summary>
    ''' Date is a value type, so an omitted dtPaymentDate, like dtEventDateTime, leaves
    ''' DateTime.MinValue rather than Nothing.
    ''' </summary>
    Private _dtPaymentDate As Date
    Private _intOperationID As Integer

    <Serialization.XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal value As Integer)
            _intOperationID = value
        End Set
    End Property

    ''' <summary>
    ''' Date is the VB alias of DateTime, so this element uses the same xs:dateTime format as
    ''' dtEventDateTime.
    ''' </summary>
    <Serialization.XmlElement("dtPaymentDate")> _
    Public Property dtPaymentDate() As Date
        Get
            Return _dtPaymentDate
        End Get
        Set(ByVal value As Date)
            _dtPaymentDate = value
        End Set
    End Property

    <Serialization.XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property


    ''' <summary>
    ''' bitPayment and bitPermitCharge are independent flags. This class does not tie either one to
    ''' intPaymentTypeID or to the amounts.
    ''' </summary>
    <Serialization.XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property
    <Serialization.XmlElement("bitPermitCharge")> _
    Public Property bitPermitCharge() As Boolean
        Get
            Return _bitPermitCharge
        End Get
        Set(ByVal value As Boolean)
            _bitPermitCharge = value
        End Set
    End Property

    <Serialization.XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property

    <Serialization.XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
        End Set
    End Property

    <Serialization.XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    <Serialization.XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property

    <Serialization.XmlElement("isAddressLevyUpdated")> _
    Public Property isAddressLevyUpdated() As Boolean
        Get
            Return _isAddressLevyUpdated
        End Get
        Set(value As Boolean)
            _isAddressLevyUpdated = value
        End Set
    End Property


    <Serialization.XmlElement("intPermitID")> _
    Public Property intPermitID() As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal value As Integer)
            _intPermitID = value
        End Set
    End Property
    <Serialization.XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' The element name ends in a capital "D". XML matching is case-sensitive, so a request that
    ''' sends intStageId is ignored and the stage reads 0.
    ''' </summary>
    <Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property

    <Serialization.XmlElement("ntxtEventNotes")> _
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal value As String)
            _ntxtEventNotes = value
        End Set
    End Property


    ''' <summary>
    ''' Stays 0 when omitted. The method-specific strings that follow are accepted whatever this
    ''' value is.
    ''' </summary>
    <Serialization.XmlElement("intPaymentTypeID")> _
    Public Property intPaymentTypeID() As Integer
        Get
            Return _intPaymentTypeID
        End Get
        Set(ByVal value As Integer)
            _intPaymentTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Card number, expiry, PIN and security number are plain String properties. They appear as
    ''' ordinary elements in the SOAP request and are handed to the business object exactly as sent.
    ''' </summary>
    <Serialization.XmlElement("nvCardNumber")> _
    Public Property nvCardNumber() As String
        Get
            Return _nvCardNumber
        End Get
        Set(ByVal value As String)
            _nvCardNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Expiry month and year are strings rather than numbers, so leading zeros such as "07" survive
    ''' deserialization unchanged.
    ''' </summary>
    <Serialization.XmlElement("nvCardExpiryMonth")> _
    Public Property nvCardExpiryMonth() As String
        Get
            Return _nvCardExpiryMonth
        End Get
        Set(ByVal value As String)
            _nvCardExpiryMonth = value
        End Set
    End Property

    <Serialization.XmlElement("nvCardExpiryYear")> _
    Public Property nvCardExpiryYear() As String
        Get
            Return _nvCardExpiryYear
        End Get
        Set(ByVal value As String)
            _nvCardExpiryYear = value
        End Set
    End Property

    <Serialization.XmlElement("nvCardPin")> _
    Public Property nvCardPin() As String
        Get
            Return _nvCardPin
        End Get
        Set(ByVal value As String)
            _nvCardPin = value
        End Set
    End Property

    <Serialization.XmlElement("nvCardSecurityNumber")> _
    Public Property nvCardSecurityNumber() As String
        Get
            Return _nvCardSecurityNumber
        End Get
        Set(ByVal value As String)
            _nvCardSecurityNumber = value
        End Set
    End Property

    ''' <summary>
    ''' intCardTypeID and nvCardType, further down, are separate inputs. Neither is looked up from
    ''' the other in this class.
    ''' </summary>
    <Serialization.XmlElement("intCardTypeID")> _
    Public Property intCardTypeID() As Integer
        Get
            Return _intCardTypeID
        End Get
        Set(ByVal value As Integer)
            _intCardTypeID = value
        End Set
    End Property

    <Serialization.XmlElement("nvReceiptNumber")> _
    Public Property nvReceiptNumber() As String
        Get
            Return _nvReceiptNumber
        End Get
        Set(ByVal value As String)
            _nvReceiptNumber = value
        End Set
    End Property

    <Serialization.XmlElement("nvChequeNumber")> _
    Public Property nvChequeNumber() As String
        Get
            Return _nvChequeNumber
        End Get
        Set(ByVal value As String)
            _nvChequeNumber = value
        End Set
    End Property

    <Serialization.XmlElement("nvContactName")> _
    Public Property nvContactName() As String
        Get
            Return _nvContactName
        End Get
        Set(ByVal value As String)
            _nvContactName = value
        End Set
    End Property

    <Serialization.XmlElement("nvPayeeName")> _
    Public Property nvPayeeName() As String
        Get
            Return _nvPayeeName
        End Get
        Set(ByVal value As String)
            _nvPayeeName = value
        End Set
    End Property

    <Serialization.XmlElement("nvPayeeAddress")> _
    Public Property nvPayeeAddress() As String
        Get
            Return _nvPayeeAddress
        End Get
        Set(ByVal value As String)
            _nvPayeeAddress = value
        End Set
    End Property

    <Serialization.XmlElement("nvVoucherSerialNo")> _
    Public Property nvVoucherSerialNo() As String
        Get
            Return _nvVoucherSerialNo
        End Get
        Set(ByVal value As String)
            _nvVoucherSerialNo = value
        End Set
    End Property

    <Serialization.XmlElement("nvVoucherPinNo")> _
    Public Property nvVoucherPinNo() As String
        Get
            Return _nvVoucherPinNo
        End Get
        Set(ByVal value As String)
            _nvVoucherPinNo = value
        End Set
    End Property
    ''' <summary>
    ''' The element name has a lower-case "f"; XML names are case-sensitive, so it must be sent
    ''' exactly as written.
    ''' </summary>
    <Serialization.XmlElement("bitSMSforDriver")> _
    Public Property bitSMSforDriver() As Boolean
        Get
            Return _bitSMSforDriver
        End Get
        Set(ByVal value As Boolean)
            _bitSMSforDriver = value
        End Set
    End Property

    <Serialization.XmlElement("nvSMSNumber")> _
    Public Property nvSMSNumber() As String
        Get
            Return _nvSMSNumber
        End Get
        Set(ByVal value As String)
            _nvSMSNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike cost, levy and total, this display string has no Decimal partner.
    ''' </summary>
    <Serialization.XmlElement("monPermitChargeAmountDueDisplay")> _
    Public Property monPermitChargeAmountDueDisplay() As String
        Get
            Return _monPermitChargeAmountDueDisplay
        End Get
        Set(ByVal value As String)
            _monPermitChargeAmountDueDisplay = value
        End Set
    End Property
    ''' <summary>
    ''' Decimals are read as xs:decimal with a dot as the decimal point, whatever the server
    ''' culture, for example 12.50.
    ''' </summary>
    <Serialization.XmlElement("monPermitCost")> _
    Public Property monPermitCost() As Decimal
        Get
            Return _monPermitCost
        End Get
        Set(value As Decimal)
            _monPermitCost = value
        End Set
    End Property

    <Serialization.XmlElement("monPermitCostDisplay")> _
    Public Property monPermitCostDisplay() As String
        Get
            Return _monPermitCostDisplay
        End Get
        Set(ByVal value As String)
            _monPermitCostDisplay = value
        End Set
    End Property
    <Serialization.XmlElement("monAddressLevy")> _
    Public Property monAddressLevy() As Decimal
        Get
            Return _monAddressLevy
        End Get
        Set(value As Decimal)
            _monAddressLevy = value
        End Set
    End Property

    <Serialization.XmlElement("monAddressLevyDisplay")> _
    Public Property monAddressLevyDisplay() As String
        Get
            Return _monAddressLevyDisplay
        End Get
        Set(ByVal value As String)
            _monAddressLevyDisplay = value
        End Set
    End Property


    <Serialization.XmlElement("monPermitTotal")> _
    Public Property monPermitTotal() As Decimal
        Get
            Return _monPermitTotal
        End Get
        Set(value As Decimal)
            _monPermitTotal = value
        End Set
    End Property

    <Serialization.XmlElement("monPermitTotalDisplay")> _
    Public Property monPermitTotalDisplay() As String
        Get
            Return _monPermitTotalDisplay
        End Get
        Set(ByVal value As String)
            _monPermitTotalDisplay = value
        End Set
    End Property
    ''' <summary>
    ''' A second, display form of the expiry month. Nothing here derives it from nvCardExpiryMonth.
    ''' </summary>
    <Serialization.XmlElement("nvCardExpiryMonthDisplay")> _
    Public Property nvCardExpiryMonthDisplay() As String
        Get
            Return _nvCardExpiryMonthDisplay
        End Get
        Set(ByVal value As String)
            _nvCardExpiryMonthDisplay = value
        End Set
    End Property
    ''' <summary>
    ''' Currency code, source name, user reference and card type have no initializer, so each is
    ''' Nothing when omitted.
    ''' </summary>
    <Serialization.XmlElement("nvCurrencyCode")> _
    Public Property nvCurrencyCode() As String
        Get
            Return _nvCurrencyCode
        End Get
        Set(value As String)
            _nvCurrencyCode = value
        End Set
    End Property
    <Serialization.XmlElement("nvSourceName")> _
    Public Property nvSourceName() As String
        Get
            Return _nvSourceName
        End Get
        Set(value As String)
            _nvSourceName = value
        End Set
    End Property
    <Serialization.XmlElement("nvUserRef")> _
    Public Property nvUserRef() As String
        Get
            Return _nvUserRef
        End Get
        Set(value As String)
            _nvUserRef = value
        End Set
    End Property
    <Serialization.XmlElement("nvCardType")> _
    Public Property nvCardType() As String
        Get
            Return _nvCardType
        End Get
        Set(value As String)
            _nvCardType = value
        End Set
    End Property
    ''' <summary>
    ''' This is an Integer, so an issue number sent as "01" arrives as 1 and its leading zero is
    ''' lost, unlike the string-typed expiry fields.
    ''' </summary>
    <Serialization.XmlElement("intIssueNumber")> _
    Public Property intIssueNumber() As Integer
        Get
            Return _intIssueNumber
        End Get
        Set(value As Integer)
            _intIssueNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Start year and month are separate strings. Each is read on its own, and neither is checked
    ''' against the other or against the expiry fields.
    ''' </summary>
    <Serialization.XmlElement("nvStartDateYear")> _
    Public Property nvStartDateYear() As String
        Get
            Return _nvStartDateYear
        End Get
        Set(value As String)
            _nvStartDateYear = value
        End Set
    End Property
    <Serialization.XmlElement("nvStartDateMonth")> _
    Public Property nvStartDateMonth() As String
        Get
            Return _nvStartDateMonth
        End Get
        Set(value As String)
            _nvStartDateMonth = value
        End Set
    End Property
    ''' <summary>
    ''' Transaction reference and auth code arrive here as inputs. payPermit does not send them back
    ''' in its reply.
    ''' </summary>
    <Serialization.XmlElement("nvTransactionRef")> _
    Public Property nvTransactionRef() As String
        Get
            Return _nvTransactionRef
        End Get
        Set(value As String)
            _nvTransactionRef = value
        End Set
    End Property
    <Serialization.XmlElement("nvAuthCode")> _
    Public Property nvAuthCode() As String
        Get
            Return _nvAuthCode
        End Get
        Set(value As String)
            _nvAuthCode = value
        End Set
    End Property

    ''' <summary>
    ''' intNextStage is 0 and bitSaveStage is False when omitted. This class has no rule linking
    ''' them to intStageID.
    ''' </summary>
    <Serialization.XmlElement("intNextStage")> _
    Public Property intNextStage() As Integer
        Get
            Return _intNextStage
        End Get
        Set(ByVal value As Integer)
            _intNextStage = value
        End Set
    End Property

    <Serialization.XmlElement("bitSaveStage")> _
    Public Property bitSaveStage() As Boolean
        Get
            Return _bitSaveStage
        End Get
        Set(ByVal value As Boolean)
            _bitSaveStage = value
        End Set
    End Property

    <Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

End Class


''' <summary>
''' There is no constructor, so unlike the stage-move reply both fields start as Nothing. payPermit
''' sets both on each path, but the success path copies whatever the business object holds, which
''' may be Nothing.
''' </summary>
<Serialization.XmlRoot("payPermitResponseInfo")> _
Public Class payPermitResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
