Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' Exposes recharge card operations as ASMX SOAP methods. Every method follows one pattern: build a
''' fresh Bo_RechargeCard, assign the request to it, call one operation, and then return that
''' object's rcResponse, or, if anything in the Try throws, a new response holding only the error.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to add new recharge Card.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class RechargeCard
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Add Recharge Card, Request contains RC details, Contact Details, Payment Details and Response contains error code, error message, RC ID, RC Payment ID.")>
    Public Function AddRechargeCard(ByVal objRequest As RechargeCardRequestInfo) As RechargeCardResponseInfo
        ' Created up front so the Catch block has an object to write the error into; on success it
        ' is replaced, not filled.
        Dim objRechargeCardResponseInfo As New RechargeCardResponseInfo
        ' A business object is built for each call, so concurrent SOAP requests never share
        ' request or response state through it.
        Dim objBo_RechargeCard As New torriZa.BO.Bo_RechargeCard
        With objBo_RechargeCard
            ' Assigned before the Try, so an exception while handing over the request is not
            ' converted into an error code and reaches the caller as a SOAP fault.
            .rcRequest = objRequest
            Try
                ' The operation runs first and rcResponse is read only afterwards, so the response
                ' reflects whatever this call left in the business object.
                .AddRechargeCard()
                ' The whole object is taken as it is, so RechargeCardID, PaymentID and the error
                ' fields all come from rcResponse. If that property returns Nothing, Nothing is
                ' what the client receives.
                objRechargeCardResponseInfo = objBo_RechargeCard.rcResponse
            Catch ex As Exception
                ' This is reached only before the assignment above completes, so the object is
                ' still the fresh one. ErrorCode becomes Err.Number as text (for example, error
                ' number 5 is stored as "5"), while RechargeCardID and PaymentID stay 0.
                objRechargeCardResponseInfo.ErrorCode = Err.Number
                objRechargeCardResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ' Only drops the local reference; the response already taken from the object is returned
        ' unaffected.
        objBo_RechargeCard = Nothing
        Return objRechargeCardResponseInfo
    End Function


    <WebMethod(Description:="Activate Recharge Card, request contains event details and infoComm response details.Response contains error code, error message. ")>
    Public Function ActivateRechargeCard(ByVal objRequest As RechargeCardRequestInfo) As RechargeCardResponseInfo
        Dim objRechargeCardResponseInfo As New RechargeCardResponseInfo
        Dim objBo_RechargeCard As New torriZa.BO.Bo_RechargeCard
        With objBo_RechargeCard
            .rcRequest = objRequest
            Try
                ' This is the same flow as AddRechargeCard, with ActivateCard as the operation.
                ' The same RechargeCardRequestInfo type serves every operation, so which of its
                ' fields must be filled depends on the web method called.
                .ActivateCard()
                objRechargeCardResponseInfo = objBo_RechargeCard.rcResponse
            Catch ex As Exception
                objRechargeCardResponseInfo.ErrorCode = Err.Number
                objRechargeCardResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBo_RechargeCard = Nothing
        Return objRechargeCardResponseInfo
    End Function

    <WebMethod(Description:="Undo Recharge Card, request contains event details and infoComm response details.Response contains error code, error message.")>
    Public Function UndoRechargeCard(ByVal objRequest As RechargeCardRequestInfo) As RechargeCardResponseInfo
        Dim objRechargeCardResponseInfo As New RechargeCardResponseInfo
        Dim objBo_RechargeCard As New torriZa.BO.Bo_RechargeCard
        With objBo_RechargeCard
            .rcRequest = objRequest
            Try
                ' This is the same pattern with UndoCard; an exception here yields a response with
                ' only ErrorCode and ErrorMessage set.
                .UndoCard()
                objRechargeCardResponseInfo = objBo_RechargeCard.rcResponse
            Catch ex As Exception
                objRechargeCardResponseInfo.ErrorCode = Err.Number
                objRechargeCardResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBo_RechargeCard = Nothing
        Return objRechargeCardResponseInfo
    End Function

    <WebMethod(Description:="De-Activate Recharge Card, request contains event details and infoComm response details.Response contains error code, error message.")>
    Public Function DeActivateRechargeCard(ByVal objRequest As RechargeCardRequestInfo) As RechargeCardResponseInfo
        Dim objRechargeCardResponseInfo As New RechargeCardResponseInfo
        Dim objBo_RechargeCard As New torriZa.BO.Bo_RechargeCard
        With objBo_RechargeCard
            .rcRequest = objRequest
            Try
                ' DeActivateCard runs on the shared request type too, so the caller chooses the
                ' action by which web method it calls, not by any field in the request.
                .DeActivateCard()
                objRechargeCardResponseInfo = objBo_RechargeCard.rcResponse
            Catch ex As Exception
                objRechargeCardResponseInfo.ErrorCode = Err.Number
                objRechargeCardResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBo_RechargeCard = Nothing
        Return objRechargeCardResponseInfo
    End Function

    <WebMethod(Description:="Modify Mode Of Payment, request contains event details, Payment Details.Response contains error code, error message.")>
    Public Function ModifyModeOfPayment(ByVal objRequest As RechargeCardRequestInfo) As RechargeCardResponseInfo
        Dim objRechargeCardResponseInfo As New RechargeCardResponseInfo
        Dim objBo_RechargeCard As New torriZa.BO.Bo_RechargeCard
        With objBo_RechargeCard
            .rcRequest = objRequest
            Try
                ' The business method has the same name as this web method, but they are separate
                ' members on different classes; the request is already assigned before this call.
                .ModifyModeOfPayment()
                objRechargeCardResponseInfo = objBo_RechargeCard.rcResponse
            Catch ex As Exception
                objRechargeCardResponseInfo.ErrorCode = Err.Number
                objRechargeCardResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBo_RechargeCard = Nothing
        Return objRechargeCardResponseInfo
    End Function

    <WebMethod(Description:="Add Recharge Card Top Up, request contains payment details and infoComm response details.Response contains error code, error message.")>
    Public Function AddRechargeCardTopUp(ByVal objRequest As RechargeCardRequestInfo) As RechargeCardResponseInfo
        Dim objRechargeCardResponseInfo As New RechargeCardResponseInfo
        Dim objBo_RechargeCard As New torriZa.BO.Bo_RechargeCard
        With objBo_RechargeCard
            .rcRequest = objRequest
            Try
                ' Exceptions from AddRechargeCardTopUp come back as an ordinary response with
                ' ErrorCode set, not as a SOAP fault, so clients must inspect ErrorCode.
                .AddRechargeCardTopUp()
                objRechargeCardResponseInfo = objBo_RechargeCard.rcResponse
            Catch ex As Exception
                objRechargeCardResponseInfo.ErrorCode = Err.Number
                objRechargeCardResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBo_RechargeCard = Nothing
        Return objRechargeCardResponseInfo
    End Function

    <WebMethod(Description:="Reset not white listed RC cards, request contains from and to date to update cards in that range.Response contains error code, error message.")>
    Public Function ResetNotWhiteListedCards(ByVal objRequest As ResetNotWhiteListedRequestInfo) As RechargeCardResponseInfo
        Dim objRechargeCardResponseInfo As New RechargeCardResponseInfo
        Dim objBo_RechargeCard As New torriZa.BO.Bo_RechargeCard
        With objBo_RechargeCard
            ' This operation is fed through rcResetNotWhiteListedCards instead of rcRequest, so
            ' rcRequest stays unassigned on this business object.
            .rcResetNotWhiteListedCards = objRequest
            Try
                .ResetNotWhiteListed()
                objRechargeCardResponseInfo = objBo_RechargeCard.rcResponse
            Catch ex As Exception
                objRechargeCardResponseInfo.ErrorCode = Err.Number
                objRechargeCardResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBo_RechargeCard = Nothing
        Return objRechargeCardResponseInfo
    End Function


End Class
''' <summary>
''' XmlRoot and the XmlElement attributes fix the element names that XmlSerializer uses. Renaming a
''' property therefore leaves the wire format unchanged, but changing an attribute string changes
''' the XML that clients must send.
''' </summary>
<XmlRoot("RechargeCardRequestInfo")>
Public Class RechargeCardRequestInfo
    ''' <summary>
    ''' Value-type fields default to 0, False or Date.MinValue and keep that value when their
    ''' element is missing from the incoming XML, so the business layer cannot tell an absent number
    ''' from an explicit zero.
    ''' </summary>
    Private _intRechargeCardID As Integer
    <XmlElement("intRechargeCardID")>
    Public Property intRechargeCardID() As Integer
        Get
            Return _intRechargeCardID
        End Get
        Set(ByVal value As Integer)
            _intRechargeCardID = value
        End Set
    End Property

    ''' <summary>
    ''' String fields start as Nothing and stay Nothing when their element is absent; an empty
    ''' element deserializes as an empty string instead.
    ''' </summary>
    Private _nvRechargeCardNumber As String
    <XmlElement("nvRechargeCardNumber")>
    Public Property nvRechargeCardNumber() As String
        Get
            Return _nvRechargeCardNumber
        End Get
        Set(ByVal value As String)
            _nvRechargeCardNumber = value
        End Set
    End Property

    Private _intStageID As Integer
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property
    Private _nvStatus As String
    <XmlElement("nvStatus")>
    Public Property nvStatus() As Integer
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As Integer)
            _nvStatus = value
        End Set
    End Property
    ''' <summary>
    ''' monAdditionalCharges, monAdditionalTaxCharges, monAmount and monBalance are Decimal, so
    ''' amounts keep exact decimal digits through serialization.
    ''' </summary>
    Private _monAdditionalCharges As Decimal
    <XmlElement("monAdditionalCharges")>
    Public Property monAdditionalCharges() As Decimal
        Get
            Return _monAdditionalCharges
        End Get
        Set(ByVal value As Decimal)
            _monAdditionalCharges = value
        End Set
    End Property
    Private _monAdditionalTaxCharges As Decimal
    <XmlElement("monAdditionalTaxCharges")>
    Public Property monAdditionalTaxCharges() As Decimal
        Get
            Return _monAdditionalTaxCharges
        End Get
        Set(ByVal value As Decimal)
            _monAdditionalTaxCharges = value
        End Set
    End Property

    Private _monAmount As Decimal
    <XmlElement("monAmount")>
    Public Property monAmount() As Decimal
        Get
            Return _monAmount
        End Get
        Set(ByVal value As Decimal)
            _monAmount = value
        End Set
    End Property

    Private _monBalance As Decimal
    <XmlElement("monBalance")>
    Public Property monBalance() As Decimal
        Get
            Return _monBalance
        End Get
        Set(ByVal value As Decimal)
            _monBalance = value
        End Set
    End Property

    Private _intRechargeCardTypeID As Integer
    <XmlElement("intRechargeCardTypeID")>
    Public Property intRechargeCardTypeID() As Integer
        Get
            Return _intRechargeCardTypeID
        End Get
        Set(ByVal value As Integer)
            _intRechargeCardTypeID = value
        End Set
    End Property


    ''' <summary>
    ''' Kept as a string like the card number, so leading zeros sent by the client survive
    ''' deserialization.
    ''' </summary>
    Private _nvRechargeCardCVC As String
    <XmlElement("nvRechargeCardCVC")>
    Public Property nvRechargeCardCVC() As String
        Get
            Return _nvRechargeCardCVC
        End Get
        Set(ByVal value As String)
            _nvRechargeCardCVC = value
        End Set
    End Property

    ''' <summary>
    ''' The expiry is carried as free text, not as a Date, so its format is whatever the client
    ''' sends.
    ''' </summary>
    Private _nvRechargeCardExpiry As String
    <XmlElement("nvRechargeCardExpiry")>
    Public Property nvRechargeCardExpiry() As String
        Get
            Return _nvRechargeCardExpiry
        End Get
        Set(ByVal value As String)
            _nvRechargeCardExpiry = value
        End Set
    End Property

    Private _Name As String
    <XmlElement("Name")>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Phone As String
    <XmlElement("Phone")>
    Public Property Phone() As String
        Get
            Return _Phone
        End Get
        Set(ByVal value As String)
            _Phone = value
        End Set
    End Property

    Private _Nationality As String
    <XmlElement("Nationality")>
    Public Property Nationality() As String
        Get
            Return _Nationality
        End Get
        Set(ByVal value As String)
            _Nationality = value
        End Set
    End Property

    Private _Language As String
    <XmlElement("Language")>
    Public Property Language() As String
        Get
            Return _Language
        End Get
        Set(ByVal value As String)
            _Language = value
        End Set
    End Property


    ''' <summary>
    ''' nvEmirateID, Name, Phone, Nationality and Language are plain strings passed through
    ''' unchanged; this class applies no formatting to them.
    ''' </summary>
    Private _nvEmirateID As String
    <XmlElement("nvEmirateID")>
    Public Property nvEmirateID() As String
        Get
            Return _nvEmirateID
        End Get
        Set(ByVal value As String)
            _nvEmirateID = value
        End Set
    End Property

    Private _intOrganisationID As Integer
    <XmlElement("intOrganisationID")>
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal value As Integer)
            _intOrganisationID = value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    Private _strNotes As String
    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' The payment fields that follow sit side by side in one request with nothing here tying them
    ''' to intPaymentTypeID, so the business layer decides which of them it uses.
    ''' </summary>
    Private _intPaymentTypeID As Integer
    <XmlElement("intPaymentTypeID")>
    Public Property intPaymentTypeID() As Integer
        Get
            Return _intPaymentTypeID
        End Get
        Set(ByVal value As Integer)
            _intPaymentTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text, so the digits and any separators arrive exactly as the client sent them.
    ''' </summary>
    Private _nvCreditCardNumber As String
    <XmlElement("nvCreditCardNumber")>
    Public Property nvCreditCardNumber() As String
        Get
            Return _nvCreditCardNumber
        End Get
        Set(ByVal value As String)
            _nvCreditCardNumber = value
        End Set
    End Property


    Private _intCreditCardTypeID As Integer
    <XmlElement("intCreditCardTypeID")>
    Public Property intCreditCardTypeID() As Integer
        Get
            Return _intCreditCardTypeID
        End Get
        Set(ByVal value As Integer)
            _intCreditCardTypeID = value
        End Set
    End Property

    Private _nvAuthCode As String
    <XmlElement("nvAuthCode")>
    Public Property nvAuthCode() As String
        Get
            Return _nvAuthCode
        End Get
        Set(ByVal value As String)
            _nvAuthCode = value
        End Set
    End Property


    Private _nvChequeNumber As String
    <XmlElement("nvChequeNumber")>
    Public Property nvChequeNumber() As String
        Get
            Return _nvChequeNumber
        End Get
        Set(ByVal value As String)
            _nvChequeNumber = value
        End Set
    End Property

    Private _dtPaymentDate As Date
    <XmlElement("dtPaymentDate")>
    Public Property dtPaymentDate() As Date
        Get
            Return _dtPaymentDate
        End Get
        Set(ByVal value As Date)
            _dtPaymentDate = value
        End Set
    End Property

    Private _intLocationID As Integer
    <XmlElement("intLocationID")>
    Public Property intLocationID() As Integer
        Get
            Return _intLocationID
        End Get
        Set(ByVal value As Integer)
            _intLocationID = value
        End Set
    End Property


    Private _intPaymentID As Integer
    <XmlElement("intPaymentID")>
    Public Property intPaymentID() As Integer
        Get
            Return _intPaymentID
        End Get
        Set(ByVal value As Integer)
            _intPaymentID = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer ignores this private field; only the public nvInfoCommResponse property
    ''' further down is serialized.
    ''' </summary>
    Private _nvInfoCommResponse As String
    ''' <summary>
    ''' Defaults to False, so a request without an isSuccess element reads as unsuccessful.
    ''' </summary>
    Private _isSuccess As Boolean
    <XmlElement("isSuccess")>
    Public Property isSuccess() As Boolean
        Get
            Return _isSuccess
        End Get
        Set(ByVal value As Boolean)
            _isSuccess = value
        End Set
    End Property

    <XmlElement("nvInfoCommResponse")>
    Public Property nvInfoCommResponse() As String
        Get
            Return _nvInfoCommResponse
        End Get
        Set(ByVal value As String)
            _nvInfoCommResponse = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer writes this as an xs:dateTime. A Utc value gets a Z suffix, a Local value gets
    ''' its offset, and an Unspecified value gets neither.
    ''' </summary>
    Private _dtEventDateTime As Date
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property
    Private _intReasonID As Integer
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    Private _strDescCol As String
    <XmlElement("strDescCol")>
    Public Property strDescCol() As String
        Get
            Return _strDescCol
        End Get
        Set(ByVal value As String)
            _strDescCol = value
        End Set
    End Property

    Private _intEventDescID As Integer
    <XmlElement("intEventDescID")>
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property

    Private _intEventTypeID As Integer
    <XmlElement("intEventTypeID")>
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    Private _intOperationID As Integer
    <XmlElement("intOperationID")>
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal value As Integer)
            _intOperationID = value
        End Set
    End Property

End Class

<XmlRoot("ResetNotWhiteListedRequestInfo")>
Public Class ResetNotWhiteListedRequestInfo
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _nvLocaleID As String
    Private _dtFrom As Date
    Private _dtTo As Date
    Private _intReasonID As Integer

    ''' <summary>
    ''' iReasonID and intReasonID both read and write _intReasonID, so the XML may carry either
    ''' element name. If both appear, whichever XmlSerializer reads last sets the value, and
    ''' serializing writes the same number under both names.
    ''' </summary>
    <XmlElement("iReasonID")>
    Public Property iReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    ''' <summary>
    ''' dtTo and dtFrom default to Date.MinValue when absent, so a request missing either one still
    ''' deserializes and passes that value on.
    ''' </summary>
    <XmlElement("dtTo")>
    Public Property dtTo() As Date
        Get
            Return _dtTo
        End Get
        Set(ByVal value As Date)
            _dtTo = value
        End Set
    End Property

    <XmlElement("dtFrom")>
    Public Property dtFrom() As Date
        Get
            Return _dtFrom
        End Get
        Set(ByVal value As Date)
            _dtFrom = value
        End Set
    End Property

    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    <XmlElement("intReasonID")>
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
''' ErrorCode is a String, so the Err.Number assigned by the web methods is converted to its decimal
''' text. RechargeCardID and PaymentID remain 0 unless the business object set them.
''' </summary>
<XmlRoot("RechargeCardResponseInfo")>
Public Class RechargeCardResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    ''' <summary>
    ''' On failure, this holds the caught exception's Message text.
    ''' </summary>
    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    Private _RechargeCardID As Integer
    <XmlElement("RechargeCardID")>
    Public Property RechargeCardID() As Integer
        Get
            Return _RechargeCardID
        End Get
        Set(ByVal value As Integer)
            _RechargeCardID = value
        End Set
    End Property

    Private _PaymentID As Integer
    <XmlElement("PaymentID")>
    Public Property PaymentID() As Integer
        Get
            Return _PaymentID
        End Get
        Set(ByVal value As Integer)
            _PaymentID = value
        End Set
    End Property
End Class
