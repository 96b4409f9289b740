' Exposes two ASMX SOAP operations: one records a payment against a suspense account, and one
' adjusts a ticket balance. Each operation has its own XML-serializable request and response
' classes. Each web method hands the deserialized request object to a business object in the
' torriZa.BO namespace and runs that object's operation. It then copies the business object's
' result fields into a new response instance and returns it. Exceptions raised by the business
' operation come back as ErrorCode and ErrorMessage values rather than SOAP faults, and the data
' classes hold nothing but backing-field properties apart from two conversions in
' AdjustBalanceRequestInfo.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' The WS-I Basic Profile 1.1 binding makes ASP.NET check the generated service description against
''' that profile, and the namespace qualifies both the SOAP operation and the XML of its request and
''' response types.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(),  _
 System.Web.Services.WebServiceAttribute(Namespace:="http://webservices.example/", Description:="This web service contains the function to Add payment to suspense account."),  _
 System.Web.Services.WebServiceBindingAttribute(ConformsTo:=System.Web.Services.WsiProfiles.BasicProfile1_1)>  _
Public Class AddPaymentToSuspense
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Although it shares the class name, this is an ordinary function, not a constructor, and the
    ''' SOAP operation takes its name. Failures still return a normal response, so callers must
    ''' inspect ErrorCode to know whether the payment was added.
    ''' </summary>
    <System.Web.Services.WebMethodAttribute(Description:="Add payment to suspense account web service , that Receives RequestInfo class object who contains required information to Add payment to suspense account,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>  _
    Public Function AddPaymentToSuspense(ByVal objRequest As AddPaymentToSuspenseRequestInfo) As AddPaymentToSuspenseResponseInfo
        ' The new response starts with ErrorCode and ErrorMessage as empty strings and
        ' intSuspenseID as 0. When the business call throws, intSuspenseID is never assigned, so
        ' the caller receives 0.
        Dim objResponseInfo As New AddPaymentToSuspenseResponseInfo
        Dim objSuspenseAccount As New torriZa.BO.BO_SuspenseAccount
        With objSuspenseAccount
            ' The request is assigned outside the Try, so an exception raised by this assignment
            ' is not turned into ErrorCode and ErrorMessage and leaves the web method as an
            ' ordinary exception.
            .AddPaymentToSuspenseRequestInfo = objRequest
            Try
                ' The business object works from the request set just above, and its results are
                ' read back from its AdjustBalanceResponseInfo-style result property,
                ' AddPaymentToSuspenseResponseInfo, on the following lines.
                .AddPaymentToSuspense()
                ' Fields are copied one by one into the locally created response instead of
                ' returning the business object's own response, so only ErrorCode, ErrorMessage
                ' and intSuspenseID reach the caller.
                objResponseInfo.ErrorCode = objSuspenseAccount.AddPaymentToSuspenseResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objSuspenseAccount.AddPaymentToSuspenseResponseInfo.ErrorMessage
                ' The suspense ID is copied only when the business call completes, and it is the
                ' sole value returned besides the two error fields.
                objResponseInfo.intSuspenseID = objSuspenseAccount.AddPaymentToSuspenseResponseInfo.intSuspenseID
            Catch ex As Exception
                ' VB fills the Err object when a Catch block runs, so its Number becomes the
                ' string error code while the exception's message becomes the error message.
                objResponseInfo.ErrorCode = CStr(Err.Number)
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ' Clears the local reference once the results are copied; the returned response keeps no
        ' link to the business object.
        objSuspenseAccount = Nothing
        Return objResponseInfo
    End Function
End Class

''' <summary>
''' The fixed root name keeps the XML element as AddPaymentToSuspenseResponseInfo even if the class
''' is renamed.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("AddPaymentToSuspenseResponseInfo")>  _
Public Class AddPaymentToSuspenseResponseInfo
    Inherits Object

    Private _ErrorCode As String

    Private _ErrorMessage As String

    ''' <summary>
    ''' Stays 0, the Integer default, unless a successful business call supplies an ID.
    ''' </summary>
    Private _intSuspenseID As Integer

    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")>  _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set
            Me._ErrorCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")>  _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            Me._ErrorMessage = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intSuspenseID")>  _
    Public Property intSuspenseID() As Integer
        Get
            Return Me._intSuspenseID
        End Get
        Set
            Me._intSuspenseID = value
        End Set
    End Property

    ''' <summary>
    ''' Starting with empty strings rather than Nothing makes XmlSerializer write empty ErrorCode
    ''' and ErrorMessage elements instead of leaving them out, so a successful reply still carries
    ''' both elements.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' Carries the payment details into BO_SuspenseAccount exactly as received, because this layer
''' checks no field, including the card, voucher and cheque values.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("AddPaymentToSuspenseRequestInfo")>  _
Public Class AddPaymentToSuspenseRequestInfo
    Inherits Object

    ''' <summary>
    ''' When an element is absent from the request XML, Integer fields stay 0, Date fields stay
    ''' Date.MinValue and String fields stay Nothing, and the business object receives those
    ''' defaults.
    ''' </summary>
    Private _intAttendantID As Integer

    Private _strNotes As String

    Private _dtEventDateTime As Date

    Private _intStageID As Integer

    Private _intOrganisationID As Integer

    Private _dtDateOfPayment As Date

    ''' <summary>
    ''' The amount is held as a Double, unlike the Decimal money fields of AdjustBalanceRequestInfo,
    ''' so it is described and serialized as an xs:double value.
    ''' </summary>
    Private _monPaymentAmount As Double

    Private _intPaymentTypeID As Integer

    Private _nvReceiptNumber As String

    Private _strReg As String

    Private _strPCNNumber As String

    Private _nv_ChequeNo As String

    Private _nv_CardNumber As String

    Private _nv_CardholderName As String

    Private _nv_CardExpiryMonth As String

    Private _nv_CardExpiryYear As String

    Private _nv_CardholderAddress As String

    Private _nv_PhoneNumber As String

    Private _nv_ContactName As String

    Private _nv_VoucherNumber As String

    Private _nv_VoucherPin As String

    Private _nv_CardTypes As String

    Private _nvStartDateMonth As String

    Private _nvStartDateYear As String

    Private _intIssueNumber As Integer

    Private _nvCardType As String

    Private _nvUserRef As String

    Private _nvSourceName As String

    Private _nvCurrencyCode As String

    Private _nv_CardSecurityNumber As String

    Private _nvAuthCode As String

    Private _nvTransactionRef As String

    Private _intCardTypeID As Integer

    Private _nvStatus As String

    Private _intSourceTypeID As Integer

    Private _nvLocaleID As String

    <System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>  _
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set
            Me._nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' Without an XmlElement attribute the serializer uses the property name, so the element is
    ''' still intSourceTypeID like its neighbours.
    ''' </summary>
    Public Property intSourceTypeID() As Integer
        Get
            Return Me._intSourceTypeID
        End Get
        Set
            Me._intSourceTypeID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvStatus")>  _
    Public Property nvStatus() As String
        Get
            Return Me._nvStatus
        End Get
        Set
            Me._nvStatus = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intCardTypeID")>  _
    Public Property intCardTypeID() As Integer
        Get
            Return Me._intCardTypeID
        End Get
        Set
            Me._intCardTypeID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_CardSecurityNumber")>  _
    Public Property nv_CardSecurityNumber() As String
        Get
            Return Me._nv_CardSecurityNumber
        End Get
        Set
            Me._nv_CardSecurityNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvSourceName")>  _
    Public Property nvSourceName() As String
        Get
            Return Me._nvSourceName
        End Get
        Set
            Me._nvSourceName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvUserRef")>  _
    Public Property nvUserRef() As String
        Get
            Return Me._nvUserRef
        End Get
        Set
            Me._nvUserRef = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvCardType")>  _
    Public Property nvCardType() As String
        Get
            Return Me._nvCardType
        End Get
        Set
            Me._nvCardType = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intIssueNumber")>  _
    Public Property intIssueNumber() As Integer
        Get
            Return Me._intIssueNumber
        End Get
        Set
            Me._intIssueNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvStartDateYear")>  _
    Public Property nvStartDateYear() As String
        Get
            Return Me._nvStartDateYear
        End Get
        Set
            Me._nvStartDateYear = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvStartDateMonth")>  _
    Public Property nvStartDateMonth() As String
        Get
            Return Me._nvStartDateMonth
        End Get
        Set
            Me._nvStartDateMonth = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvCurrencyCode")>  _
    Public Property nvCurrencyCode() As String
        Get
            Return Me._nvCurrencyCode
        End Get
        Set
            Me._nvCurrencyCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_CardTypes")>  _
    Public Property nv_CardTypes() As String
        Get
            Return Me._nv_CardTypes
        End Get
        Set
            Me._nv_CardTypes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_VoucherPin")>  _
    Public Property nv_VoucherPin() As String
        Get
            Return Me._nv_VoucherPin
        End Get
        Set
            Me._nv_VoucherPin = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_VoucherNumber")>  _
    Public Property nv_VoucherNumber() As String
        Get
            Return Me._nv_VoucherNumber
        End Get
        Set
            Me._nv_VoucherNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_ContactName")>  _
    Public Property nv_ContactName() As String
        Get
            Return Me._nv_ContactName
        End Get
        Set
            Me._nv_ContactName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_PhoneNumber")>  _
    Public Property nv_PhoneNumber() As String
        Get
            Return Me._nv_PhoneNumber
        End Get
        Set
            Me._nv_PhoneNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_CardholderAddress")>  _
    Public Property nv_CardholderAddress() As String
        Get
            Return Me._nv_CardholderAddress
        End Get
        Set
            Me._nv_CardholderAddress = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_CardExpiryYear")>  _
    Public Property nv_CardExpiryYear() As String
        Get
            Return Me._nv_CardExpiryYear
        End Get
        Set
            Me._nv_CardExpiryYear = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_CardExpiryMonth")>  _
    Public Property nv_CardExpiryMonth() As String
        Get
            Return Me._nv_CardExpiryMonth
        End Get
        Set
            Me._nv_CardExpiryMonth = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_CardholderName")>  _
    Public Property nv_CardholderName() As String
        Get
            Return Me._nv_CardholderName
        End Get
        Set
            Me._nv_CardholderName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_CardNumber")>  _
    Public Property nv_CardNumber() As String
        Get
            Return Me._nv_CardNumber
        End Get
        Set
            Me._nv_CardNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nv_ChequeNo")>  _
    Public Property nv_ChequeNo() As String
        Get
            Return Me._nv_ChequeNo
        End Get
        Set
            Me._nv_ChequeNo = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("strPCNNumber")>  _
    Public Property strPCNNumber() As String
        Get
            Return Me._strPCNNumber
        End Get
        Set
            Me._strPCNNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("strReg")>  _
    Public Property strReg() As String
        Get
            Return Me._strReg
        End Get
        Set
            Me._strReg = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intAttendantID")>  _
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set
            Me._intAttendantID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("strNotes")>  _
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set
            Me._strNotes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("dtEventDateTime")>  _
    Public Property dtEventDateTime() As Date
        Get
            Return Me._dtEventDateTime
        End Get
        Set
            Me._dtEventDateTime = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intStageID")>  _
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set
            Me._intStageID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvReceiptNumber")>  _
    Public Property nvReceiptNumber() As String
        Get
            Return Me._nvReceiptNumber
        End Get
        Set
            Me._nvReceiptNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intPaymentTypeID")>  _
    Public Property intPaymentTypeID() As Integer
        Get
            Return Me._intPaymentTypeID
        End Get
        Set
            Me._intPaymentTypeID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("monPaymentAmount")>  _
    Public Property monPaymentAmount() As Double
        Get
            Return Me._monPaymentAmount
        End Get
        Set
            Me._monPaymentAmount = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("dtDateOfPayment")>  _
    Public Property dtDateOfPayment() As Date
        Get
            Return Me._dtDateOfPayment
        End Get
        Set
            Me._dtDateOfPayment = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intOrganisationID")>  _
    Public Property intOrganisationID() As Integer
        Get
            Return Me._intOrganisationID
        End Get
        Set
            Me._intOrganisationID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvTransactionRef")>  _
    Public Property nvTransactionRef() As String
        Get
            Return Me._nvTransactionRef
        End Get
        Set
            Me._nvTransactionRef = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvAuthCode")>  _
    Public Property nvAuthCode() As String
        Get
            Return Me._nvAuthCode
        End Get
        Set
            Me._nvAuthCode = value
        End Set
    End Property
End Class

''' <summary>
''' Uses the same binding and namespace as AddPaymentToSuspense, and its single operation below
''' adjusts a ticket balance through BO_Ticket.
''' </summary>
<System.Web.Services.WebServiceAttribute(Namespace:="http://webservices.example/", Description:="This web service contains the functions to put the Ticket on Hold."),  _
 Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(),  _
 System.Web.Services.WebServiceBindingAttribute(ConformsTo:=System.Web.Services.WsiProfiles.BasicProfile1_1)>  _
Public Class AdjustBalance
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Follows the same pattern as AddPaymentToSuspense but returns only ErrorCode and
    ''' ErrorMessage, because no identifier is copied back from the ticket operation.
    ''' </summary>
    <System.Web.Services.WebMethodAttribute(Description:="Receives RequestInfo class object which contains required information for Adjust balance Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>  _
    Public Function AdjustBalance(ByVal objRequest As AdjustBalanceRequestInfo) As AdjustBalanceResponseInfo
        ' AdjustBalanceResponseInfo sets no defaults, so ErrorCode and ErrorMessage stay Nothing
        ' unless assigned below, and XmlSerializer then omits those elements from the reply.
        Dim objResponseInfo As New AdjustBalanceResponseInfo
        Dim objTicket As New torriZa.BO.BO_Ticket
        With objTicket
            ' The request is assigned before the Try, so an exception from this assignment escapes
            ' the method instead of being reported through ErrorCode and ErrorMessage.
            .AdjustBalanceRequestInfo = objRequest
            Try
                ' BO_Ticket reads the AdjustBalanceRequestInfo set above, and its results are
                ' taken afterwards from its AdjustBalanceResponseInfo property.
                .AdjustBalance()
                objResponseInfo.ErrorCode = objTicket.AdjustBalanceResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objTicket.AdjustBalanceResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Failures are mapped the same way as in the suspense operation: the VB Err number
                ' becomes the string error code and the exception message becomes the error
                ' message.
                objResponseInfo.ErrorCode = CStr(Err.Number)
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objTicket = Nothing
        Return objResponseInfo
    End Function
End Class

''' <summary>
''' Carries the ticket's amounts, event details and stage choices to BO_Ticket. All four money
''' values are Decimal, so they keep exact decimal digits through serialization.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("AdjustBalanceRequestInfo")>  _
Public Class AdjustBalanceRequestInfo
    Inherits Object

    Private _intAttendantID As Integer

    Private _intTicketID As Integer

    ''' <summary>
    ''' The value is stored as a String but exposed as an Integer, with the intStageID property
    ''' converting in both directions.
    ''' </summary>
    Private _intStageID As String

    Private _dtEventDateTime As Date

    Private _monBalanceOutstanding As Decimal

    Private _monTotalPaidToDate As Decimal

    Private _monAdditionalAmount As Decimal

    Private _monAdjustAmount As Decimal

    Private _nvStatus As String

    Private _nvDesc As String

    Private _intEventTypeID As Integer

    Private _intEventDescID As Integer

    Private _strNotes As String

    Private _intReasonID As Integer

    Private _nvAdditionalEvent As String

    Private _intNextStageID As Integer

    ''' <summary>
    ''' The value is stored as an Integer but exposed as a Boolean through bitSaveStageID, which
    ''' converts in both directions.
    ''' </summary>
    Private _bitSaveStageID As Integer

    Private _nvLocaleID As String

    ''' <summary>
    ''' This element name ends in a lowercase d, and XML names are case-sensitive. AdjustBalance
    ''' clients must therefore send intAttendantId, while AddPaymentToSuspense clients send
    ''' intAttendantID.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("intAttendantId")>  _
    Public Property intAttendantId() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set
            Me._intAttendantID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intTicketID")>  _
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set
            Me._intTicketID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intStageID")>  _
    Public Property intStageID() As Integer
        Get
            ' CInt parses the stored text back into a number; for example, setting 12 stores "12"
            ' and reading it returns 12. The setter is the only writer and always stores CStr of
            ' an Integer, so a value it has set always parses.
            Return CInt(Me._intStageID)
        End Get
        Set
            ' CStr of an Integer gives plain digits with an optional leading minus sign, which is
            ' the form CInt reads back in the getter.
            Me._intStageID = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Without an XmlElement attribute the element name defaults to dtEventDateTime, and a request
    ''' that leaves it out gets Date.MinValue.
    ''' </summary>
    Public Property dtEventDateTime() As Date
        Get
            Return Me._dtEventDateTime
        End Get
        Set
            Me._dtEventDateTime = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("strNotes")>  _
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set
            Me._strNotes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intReasonID")>  _
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set
            Me._intReasonID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvStatus")>  _
    Public Property nvStatus() As String
        Get
            Return Me._nvStatus
        End Get
        Set
            Me._nvStatus = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvDesc")>  _
    Public Property nvDesc() As String
        Get
            Return Me._nvDesc
        End Get
        Set
            Me._nvDesc = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intEventTypeID")>  _
    Public Property intEventTypeID() As Integer
        Get
            Return Me._intEventTypeID
        End Get
        Set
            Me._intEventTypeID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intEventDescID")>  _
    Public Property intEventDescID() As Integer
        Get
            Return Me._intEventDescID
        End Get
        Set
            Me._intEventDescID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("monBalanceOutstanding")>  _
    Public Property monBalanceOutstanding() As Decimal
        Get
            Return Me._monBalanceOutstanding
        End Get
        Set
            Me._monBalanceOutstanding = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("monTotalPaidToDate")>  _
    Public Property monTotalPaidToDate() As Decimal
        Get
            Return Me._monTotalPaidToDate
        End Get
        Set
            Me._monTotalPaidToDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("monAdditionalAmount")>  _
    Public Property monAdditionalAmount() As Decimal
        Get
            Return Me._monAdditionalAmount
        End Get
        Set
            Me._monAdditionalAmount = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("monAdjustAmount")>  _
    Public Property monAdjustAmount() As Decimal
        Get
            Return Me._monAdjustAmount
        End Get
        Set
            Me._monAdjustAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Without an XmlElement attribute this serializes as nvAdditionalEvent by default, and it is
    ''' Nothing when the request omits it.
    ''' </summary>
    Public Property nvAdditionalEvent() As String
        Get
            Return Me._nvAdditionalEvent
        End Get
        Set
            Me._nvAdditionalEvent = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intNextStageID")>  _
    Public Property intNextStageID() As Integer
        Get
            Return Me._intNextStageID
        End Get
        Set
            Me._intNextStageID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("bitSaveStageID")>  _
    Public Property bitSaveStageID() As Boolean
        Get
            ' CBool treats any nonzero Integer as True and 0 as False, so both -1 from the setter
            ' and any other nonzero value read back as True.
            Return CBool(Me._bitSaveStageID)
        End Get
        Set
            ' In VB, CInt(True) yields -1 and CInt(False) yields 0. Setting True therefore stores
            ' -1, and the getter turns it back into True.
            Me._bitSaveStageID = CInt(value)
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>  _
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set
            Me._nvLocaleID = value
        End Set
    End Property
End Class

''' <summary>
''' Unlike AddPaymentToSuspenseResponseInfo, this class has no constructor and no ID field, so both
''' strings start as Nothing.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("AdjustBalanceResponseInfo")>  _
Public Class AdjustBalanceResponseInfo
    Inherits Object

    Private _ErrorCode As String

    Private _ErrorMessage As String

    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")>  _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set
            Me._ErrorCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")>  _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            Me._ErrorMessage = value
        End Set
    End Property
End Class
