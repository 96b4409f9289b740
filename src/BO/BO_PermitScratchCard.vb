' Records scratch card permit sales and payments in the database through two stored procedures,
' with an optional card charge through the payment gateway library. A caller first sets the
' matching request property, then calls IssueScratchCardPermit or PayScratchCardPermit, then reads
' the matching response property. The outcomes of the database and gateway calls are reported
' through ErrorCode and ErrorMessage rather than thrown. "000" marks success, "111" any non-SQL
' exception, and other codes come from SQL errors or the gateway. Paying calls the same payment
' procedure twice: first to log an event, then to record the payment. The event ID returned by the
' first call links the two, and for payment type 2 the card is charged between the calls.
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports torriZa.Exceptions
Imports torriZa.Utility
Imports torriZa.PayservePaymentIntegration
Imports System.Configuration

Namespace BO
''' <summary>
''' Holds one request and one response object per operation; each public method reads only its own
''' request and writes only its own response.
''' </summary>
Public Class BO_PermitScratchCard
    Implements IDisposable

    ''' <summary>
    ''' Must be assigned before PayScratchCardPermit runs; its parameter building sits outside the
    ''' Try, so a missing request throws to the caller instead of filling ErrorCode.
    ''' </summary>
    Private _PayScratchCardPermitRequestInfo As PayScratchCardPermitRequestInfo
    Private _PayScratchCardPermitResponseInfo As PayScratchCardPermitResponseInfo
    ''' <summary>
    ''' Must be assigned before IssueScratchCardPermit runs, for the same reason as the payment
    ''' request.
    ''' </summary>
    Private _IssueScratchCardPermitRequestInfo As IssueScratchCardPermitRequestInfo
    Private _IssueScratchCardPermitResponseInfo As IssueScratchCardPermitResponseInfo

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Only the response objects are created here, so callers can read ErrorCode after any call;
    ''' request objects stay Nothing until the caller supplies them.
    ''' </summary>
    Public Sub New()
        _PayScratchCardPermitResponseInfo = New PayScratchCardPermitResponseInfo()
        _IssueScratchCardPermitResponseInfo = New IssueScratchCardPermitResponseInfo()
    End Sub

    Public Property PayScratchCardPermitResponseInfo() As PayScratchCardPermitResponseInfo
        Get
            Return _PayScratchCardPermitResponseInfo
        End Get
        Set(ByVal value As PayScratchCardPermitResponseInfo)
            _PayScratchCardPermitResponseInfo = value
        End Set
    End Property

    Public Property PayScratchCardPermitRequestInfo() As PayScratchCardPermitRequestInfo
        Get
            Return _PayScratchCardPermitRequestInfo
        End Get
        Set(ByVal value As PayScratchCardPermitRequestInfo)
            _PayScratchCardPermitRequestInfo = value
        End Set
    End Property

    Public Property IssueScratchCardPermitResponseInfo() As IssueScratchCardPermitResponseInfo
        Get
            Return _IssueScratchCardPermitResponseInfo
        End Get
        Set(ByVal value As IssueScratchCardPermitResponseInfo)
            _IssueScratchCardPermitResponseInfo = value
        End Set
    End Property

    Public Property IssueScratchCardPermitRequestInfo() As IssueScratchCardPermitRequestInfo
        Get
            Return _IssueScratchCardPermitRequestInfo
        End Get
        Set(ByVal value As IssueScratchCardPermitRequestInfo)
            _IssueScratchCardPermitRequestInfo = value
        End Set
    End Property

    Public Sub PayScratchCardPermit()
        ' VB array bounds are inclusive, so this holds 28 parameters, indexes 0 to 27, all reused
        ' across both stored procedure calls below.
        Dim oSqlParameters(27) As SqlParameter

        oSqlParameters(0) = New SqlParameter("@int_ScratchCardSaleID", System.Data.SqlDbType.Int)
        oSqlParameters(0).Value = _PayScratchCardPermitRequestInfo.intScratchCardSaleID

        oSqlParameters(1) = New SqlParameter("@int_AttendantID", System.Data.SqlDbType.Int)
        oSqlParameters(1).Value = _PayScratchCardPermitRequestInfo.intAttendantID

        oSqlParameters(2) = New SqlParameter("@dt_EventDateTime", System.Data.SqlDbType.DateTime)
        oSqlParameters(2).Value = _PayScratchCardPermitRequestInfo.dtEventDateTime

        oSqlParameters(3) = New SqlParameter("@ntxt_EventNotes", System.Data.SqlDbType.NText)
        ' Empty strings are sent as SQL NULL; IIf evaluates both arguments, and a Nothing string
        ' throws on Equals here, before the Try is entered.
        oSqlParameters(3).Value = IIf(_PayScratchCardPermitRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.ntxtEventNotes)

        oSqlParameters(4) = New SqlParameter("@int_PaymentTypeID", System.Data.SqlDbType.Int)
        oSqlParameters(4).Value = _PayScratchCardPermitRequestInfo.intPaymentTypeID

        oSqlParameters(5) = New SqlParameter("@nv_CardNumber", System.Data.SqlDbType.NVarChar, 20)
        oSqlParameters(5).Value = IIf(_PayScratchCardPermitRequestInfo.nvCardNumber.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvCardNumber)

        oSqlParameters(6) = New SqlParameter("@nv_CardExpiryMonth", System.Data.SqlDbType.NVarChar, 2)
        oSqlParameters(6).Value = IIf(_PayScratchCardPermitRequestInfo.nvCardExpiryMonth.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvCardExpiryMonth)

        oSqlParameters(7) = New SqlParameter("@nv_CardExpiryYear", System.Data.SqlDbType.NVarChar, 4)
        oSqlParameters(7).Value = IIf(_PayScratchCardPermitRequestInfo.nvCardExpiryYear.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvCardExpiryYear)

        oSqlParameters(8) = New SqlParameter("@nv_CardPin", System.Data.SqlDbType.NVarChar, 10)
        oSqlParameters(8).Value = IIf(_PayScratchCardPermitRequestInfo.nvCardPin.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvCardPin)

        oSqlParameters(9) = New SqlParameter("@nv_CardSecurityNumber", System.Data.SqlDbType.NVarChar, 10)
        oSqlParameters(9).Value = IIf(_PayScratchCardPermitRequestInfo.nvCardSecurityNumber.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvCardSecurityNumber)

        oSqlParameters(10) = New SqlParameter("@int_CardTypeID", System.Data.SqlDbType.Int)
        ' A card type of 0 means none was chosen and becomes NULL; any other value is passed
        ' through.
        oSqlParameters(10).Value = IIf(_PayScratchCardPermitRequestInfo.intCardTypeID = 0, Convert.DBNull, _PayScratchCardPermitRequestInfo.intCardTypeID)

        oSqlParameters(11) = New SqlParameter("@nv_ReceiptNumber", System.Data.SqlDbType.NVarChar, 20)
        oSqlParameters(11).Value = IIf(_PayScratchCardPermitRequestInfo.nvReceiptNumber.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvReceiptNumber)

        oSqlParameters(12) = New SqlParameter("@nv_ChequeNumber", System.Data.SqlDbType.NVarChar, 20)
        oSqlParameters(12).Value = IIf(_PayScratchCardPermitRequestInfo.nvChequeNumber.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvChequeNumber)

        oSqlParameters(13) = New SqlParameter("@nv_ContactName", System.Data.SqlDbType.NVarChar, 70)
        oSqlParameters(13).Value = IIf(_PayScratchCardPermitRequestInfo.nvContactName.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvContactName)

        oSqlParameters(14) = New SqlParameter("@nv_PayeeName", System.Data.SqlDbType.NVarChar, 70)
        oSqlParameters(14).Value = IIf(_PayScratchCardPermitRequestInfo.nvPayeeName.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvPayeeName)

        oSqlParameters(15) = New SqlParameter("@nv_PayeeAddress", System.Data.SqlDbType.NVarChar, 120)
        oSqlParameters(15).Value = IIf(_PayScratchCardPermitRequestInfo.nvPayeeAddress.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvPayeeAddress)

        oSqlParameters(16) = New SqlParameter("@nv_VoucherSerialNo", System.Data.SqlDbType.NVarChar, 50)
        oSqlParameters(16).Value = IIf(_PayScratchCardPermitRequestInfo.nvVoucherSerialNo.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvVoucherSerialNo)

        oSqlParameters(17) = New SqlParameter("@nv_VoucherPinNo", System.Data.SqlDbType.NVarChar, 20)
        oSqlParameters(17).Value = IIf(_PayScratchCardPermitRequestInfo.nvVoucherPinNo.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvVoucherPinNo)

        oSqlParameters(18) = New SqlParameter("@bit_SMSforDriver", System.Data.SqlDbType.Bit)
        oSqlParameters(18).Value = _PayScratchCardPermitRequestInfo.bitSMSforDriver

        oSqlParameters(19) = New SqlParameter("@nv_SMSNumber", System.Data.SqlDbType.NVarChar, 50)
        oSqlParameters(19).Value = IIf(_PayScratchCardPermitRequestInfo.nvSMSNumber.Equals(String.Empty), Convert.DBNull, _PayScratchCardPermitRequestInfo.nvSMSNumber)

        oSqlParameters(20) = New SqlParameter("@mon_TotalCost", SqlDbType.Money)
        oSqlParameters(20).Value = _PayScratchCardPermitRequestInfo.monTotalCost

        oSqlParameters(21) = New SqlParameter("@mon_TotalCost_Display", SqlDbType.NVarChar, 20)
        oSqlParameters(21).Value = _PayScratchCardPermitRequestInfo.monTotalCostDisplay

        oSqlParameters(22) = New SqlParameter("@nv_CardExpiryMonth_Display", SqlDbType.NVarChar, 20)
        oSqlParameters(22).Value = _PayScratchCardPermitRequestInfo.nvCardExpiryMonthDisplay

        oSqlParameters(23) = New SqlParameter("@int_StageID", SqlDbType.Int)
        oSqlParameters(23).Value = _PayScratchCardPermitRequestInfo.intStageID

        ' No value yet; it is set to one of two operation names before each call, and that name
        ' tells the procedure which step to perform.
        oSqlParameters(24) = New SqlParameter("@nv_Operation", System.Data.SqlDbType.NVarChar, 100)
        oSqlParameters(25) = New SqlParameter("@intEventID", System.Data.SqlDbType.Int)
        ' Zero on the first call; the second call replaces it with the event ID returned by the
        ' first.
        oSqlParameters(25).Value = 0
        oSqlParameters(26) = New SqlParameter("@nv_AuthCode", System.Data.SqlDbType.NVarChar, 50)
        oSqlParameters(27) = New SqlParameter("@nv_TRef", System.Data.SqlDbType.NVarChar, 50)

        ' Only payment type 5 carries a caller-supplied auth code into the database; for type 2
        ' both values are overwritten later with the gateway's auth code and reference.
        If _PayScratchCardPermitRequestInfo.intPaymentTypeID = 5 Then
            oSqlParameters(26).Value = _PayScratchCardPermitRequestInfo.nvAuthCode
            oSqlParameters(27).Value = Convert.DBNull
        Else
            oSqlParameters(26).Value = Convert.DBNull
            oSqlParameters(27).Value = Convert.DBNull
        End If

        Try
            Dim strMessage As String = String.Empty
            Dim intResponseCode As Integer = 0
            Dim strAuthCode As String = String.Empty
            Dim strTransactionRef As String = String.Empty
            Dim intEventId As Long = 0

            'First execute stored procedure to changed permit state due to payment.
            oSqlParameters(24).Value = "PayScratchCardPermitEventEntry"
            ' The event entry runs before any card charge, so a declined or failed charge still
            ' leaves this event recorded, with no payment entry after it.
            intEventId = CInt(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayScratchCardPermit]", oSqlParameters))

            ' Every type except 2 goes straight to the payment entry; type 2 reaches it only if
            ' ProcessPayment returns True, and the ElseIf short-circuits so the gateway is never
            ' called for other types.
            If (_PayScratchCardPermitRequestInfo.intPaymentTypeID <> 2) Then
                'Accepting PayScratchCard and not initiating payment for Cash/Cheque/Voucher
                oSqlParameters(24).Value = "PayScratchCardPermitPaymentEntry"
                oSqlParameters(25).Value = intEventId
                Dim SuccessPayScratchPermitMsg As String
                ' The procedure's scalar result is used directly as the success message shown to
                ' the caller.
                SuccessPayScratchPermitMsg = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayScratchCardPermit]", oSqlParameters))
                _PayScratchCardPermitResponseInfo.ErrorCode = "000"
                _PayScratchCardPermitResponseInfo.ErrorMessage = SuccessPayScratchPermitMsg
            ElseIf Me.ProcessPayment(intResponseCode, strMessage, strAuthCode, strTransactionRef) = True Then
                'Payment approved, commit payment now
                oSqlParameters(24).Value = "PayScratchCardPermitPaymentEntry"
                ' Same second call as above, but it carries the gateway's auth code and
                ' transaction reference instead of NULLs.
                oSqlParameters(25).Value = intEventId
                oSqlParameters(26).Value = strAuthCode
                oSqlParameters(27).Value = strTransactionRef
                Dim SuccessPayScratchPermitMsg As String
                SuccessPayScratchPermitMsg = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayScratchCardPermit]", oSqlParameters))
                _PayScratchCardPermitResponseInfo.ErrorCode = "000"
                _PayScratchCardPermitResponseInfo.ErrorMessage = SuccessPayScratchPermitMsg
            Else
                'Payment declined, do not commit
                _PayScratchCardPermitResponseInfo.ErrorCode = intResponseCode.ToString()
                _PayScratchCardPermitResponseInfo.ErrorMessage = "This transaction has been rejected by payment processor: " + strMessage
            End If
        Catch ex As System.Data.SqlClient.SqlException
            ' The stored procedure signals a conflicting state change by raising an error whose
            ' message text is exactly "001"; any other SQL error falls back to its error number
            ' and raw message.
            Dim strErrrorCode As String = ex.Message

            If strErrrorCode = "001" Then
                _PayScratchCardPermitResponseInfo.ErrorCode = "001"
                _PayScratchCardPermitResponseInfo.ErrorMessage = "This action is not now permitted on this Permit as another user has moved it into a state where this action is not permitted."
            Else
                _PayScratchCardPermitResponseInfo.ErrorCode = CStr(ex.Number)
                _PayScratchCardPermitResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As System.Exception
            _PayScratchCardPermitResponseInfo.ErrorCode = "111"
            _PayScratchCardPermitResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Releases the array reference; the parameters are not reused after this method
            ' returns.
            oSqlParameters = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the gateway answers with response code 2000, and then fills the auth
    ''' code and reference. On False, intResponseCode and strMessage are filled from the library's
    ''' response code message table.
    ''' </summary>
    Private Function ProcessPayment(ByRef intResponseCode As Integer, ByRef strMessage As String, ByRef strAuthCode As String, ByRef strTransactionRef As String) As Boolean
        Dim PayServeThirdPartyCore As PayservePaymentIntegration.PayserveThirdPartyCore
        ' Built outside the Try, so a parse error in card dates or settings escapes to
        ' PayScratchCardPermit's general catch and is reported as "111".
        Dim RequestnfoInstance As RequestInfo = GetRequestInfo()
        Dim ResponseInfoInstance As ResponseInfo = Nothing
        Dim res As Boolean = False

        Try
            PayServeThirdPartyCore = New PayservePaymentIntegration.PayserveThirdPartyCore()
            ResponseInfoInstance = PayServeThirdPartyCore.Request(RequestnfoInstance)
            res = True
        Catch ex As Exception
            ' The exception is logged with the client reference so a failed gateway call can be
            ' traced to its permit and user.
            System.Diagnostics.Trace.TraceError("Payment gateway request failed for client reference " & RequestnfoInstance.ClientReference & ": " & ex.ToString())
        End Try
        If res = False Then
            ' Any exception from the request is reported as code 9000, with its text taken from
            ' the same message table that is used for gateway responses.
            intResponseCode = 9000
            strMessage = PayservePaymentIntegration.PayServeEnums.ResponseCodeMessages.Item(intResponseCode).ToString()
            Return False
        Else
            ' ResponseCode is text, so it is parsed here; non-numeric text throws FormatException,
            ' which surfaces in the caller as "111".
            If Int32.Parse(ResponseInfoInstance.PayServeResponseObject.ResponseCode) = 2000 Then
                strAuthCode = ResponseInfoInstance.AuthCode
                strTransactionRef = ResponseInfoInstance.TransactionReference
                strMessage = String.Empty
                Return True
            Else
                ' The text code is converted implicitly to Integer for the message lookup and for
                ' the ErrorCode the caller reports.
                intResponseCode = ResponseInfoInstance.PayServeResponseObject.ResponseCode
                strMessage = PayservePaymentIntegration.PayServeEnums.ResponseCodeMessages.Item(intResponseCode).ToString()
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps the payment request onto the gateway request; amount, date, currency, card scheme, card
    ''' dates, issue number, client reference and message version are set here.
    ''' </summary>
    Private Function GetRequestInfo() As RequestInfo
        Dim RequestInfo As New RequestInfo()
        RequestInfo.CustomerName = _PayScratchCardPermitRequestInfo.nvPayeeName
        RequestInfo.LocationName = _PayScratchCardPermitRequestInfo.nvPayeeAddress
        RequestInfo.ApacsMessageType = PayServeEnums.ApacsMessageType._B2
        RequestInfo.Amount = _PayScratchCardPermitRequestInfo.monTotalCost 'need exact cents value
        ' Local server time is used, not the event time the caller supplied for the database
        ' entry.
        RequestInfo.TransactionDate = DateTime.Now

        ' Enum names carry a leading underscore, so removing it gives the plain code. For example,
        ' " gbp " trims and upper-cases to "GBP", which matches _GBP.
        Select Case _PayScratchCardPermitRequestInfo.nvCurrencyCode.Trim.ToUpper
            Case PayServeEnums.CurrencyCode._GBP.ToString.Replace("_", String.Empty).ToString
                RequestInfo.CurrencyCode = PayServeEnums.CurrencyCode._GBP
            Case PayServeEnums.CurrencyCode._EUR.ToString.Replace("_", String.Empty).ToString
                RequestInfo.CurrencyCode = PayServeEnums.CurrencyCode._EUR
            Case PayServeEnums.CurrencyCode._USD.ToString.Replace("_", String.Empty).ToString
                RequestInfo.CurrencyCode = PayServeEnums.CurrencyCode._USD
            Case Else
                ' Any other currency uses the DefaultCurrencyCode app setting converted with
                ' CType; a missing setting fails at ToString with a NullReferenceException.
                RequestInfo.CurrencyCode = CType(ConfigurationManager.AppSettings("DefaultCurrencyCode").ToString(), PayServeEnums.CurrencyCode)
        End Select

        ' Matching is exact after lower-casing. The three commented names, and any name not
        ' listed, leave SchemeType at whatever a new RequestInfo holds.
        Select Case _PayScratchCardPermitRequestInfo.nvCardType.ToLower
            Case "visa"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.Visa
            Case "amex"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.American_Express
            Case "diners club / carte blanche"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.Diners_Club
            Case "discover" 'Discover card is available in USA It is acquired in USA and hence cannot be paid for tickets issued in UK. Related to USA Merchant Account processing.
            Case "enroute" 'En Route,  needed for canadian merchant account processing.
            Case "jcb" 'JCB is common in Asian countries and is supported by American Express. It can be used for paying transactions on GDS, needed for Canada, USA specific merchant account processing.
            Case "mastercard"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.Mastercard
            Case "switch / maestro"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.Maestro_International
            Case "solo"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.Solo
            Case "corporate visa credit"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.Corporate_Visa_Credit
            Case "visa delta"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.Visa_Delta
            Case "maestro domestic"
                RequestInfo.SchemeType = PayServeEnums.SchemeType.Maestro_Domestic
        End Select

        RequestInfo.PAN = _PayScratchCardPermitRequestInfo.nvCardNumber

        ' Expiry is the first day of the given month. For example, year "2027" and month "03" give
        ' 1 March 2027. A month outside 1 to 12 or non-numeric text throws.
        Dim ExpiryOrStartDate As New DateTime(Int32.Parse(_PayScratchCardPermitRequestInfo.nvCardExpiryYear), Int32.Parse(_PayScratchCardPermitRequestInfo.nvCardExpiryMonth), 1)
        RequestInfo.ExpiryDate = ExpiryOrStartDate

        ' A start date is sent only when a start month is present; the start year must then parse
        ' as well.
        If Not String.Equals(_PayScratchCardPermitRequestInfo.nvStartDateMonth, String.Empty) Then
            ExpiryOrStartDate = New DateTime(Int32.Parse(_PayScratchCardPermitRequestInfo.nvStartDateYear), Int32.Parse(_PayScratchCardPermitRequestInfo.nvStartDateMonth), 1)
            RequestInfo.StartDate = ExpiryOrStartDate
        End If

        ' Both branches yield the request's issue number, since the Else branch only runs when
        ' that number is already 0.
        If _PayScratchCardPermitRequestInfo.intIssueNumber <> 0 Then
            RequestInfo.IssueNumber = _PayScratchCardPermitRequestInfo.intIssueNumber
        Else
            RequestInfo.IssueNumber = 0
        End If

        RequestInfo.ClientReference = _PayScratchCardPermitRequestInfo.nvUserRef '"PermitNumber/Username" String Example (UKW200 TF001)

        ' The Version setting must be numeric; 0 and 1 select the two known versions, and any
        ' other number leaves Versions unset.
        Dim value As Integer = Int32.Parse(ConfigurationManager.AppSettings("Version").ToString())
        If value = 0 Then
            RequestInfo.Versions = PayServeEnums.Versions._00
        ElseIf value = 1 Then
            RequestInfo.Versions = PayServeEnums.Versions._01
        End If
        Return RequestInfo
    End Function


    ''' <summary>
    ''' Sends an issue request to its stored procedure and, on success, stores the returned sale ID,
    ''' which a later PayScratchCardPermit call can pass as intScratchCardSaleID.
    ''' </summary>
    Public Sub IssueScratchCardPermit()
        Dim oSqlParameters(17) As SqlParameter
        oSqlParameters(0) = New SqlParameter("@intPermitID", Global.System.Data.SqlDbType.Int)
        ' A permit ID of 0 means no permit and is sent as NULL; the contact and organisation IDs
        ' below follow the same rule.
        oSqlParameters(0).Value = IIf(_IssueScratchCardPermitRequestInfo.intPermitID = 0, DBNull.Value, _IssueScratchCardPermitRequestInfo.intPermitID)

        oSqlParameters(1) = New SqlParameter("@strNotes", Global.System.Data.SqlDbType.NText)
        ' Only an exactly empty string becomes NULL; a Nothing value is not equal to String.Empty
        ' and is assigned as it is.
        If Not String.Equals(_IssueScratchCardPermitRequestInfo.strNotes, String.Empty) Then
            oSqlParameters(1).Value = _IssueScratchCardPermitRequestInfo.strNotes
        Else
            oSqlParameters(1).Value = DBNull.Value
        End If

        oSqlParameters(2) = New SqlParameter("@dtEventDateTime", Global.System.Data.SqlDbType.DateTime)
        ' The event time is taken from the server clock here, unlike the payment path, which uses
        ' the caller's dtEventDateTime.
        oSqlParameters(2).Value = DateTime.Now

        oSqlParameters(3) = New SqlParameter("@intStageId", Global.System.Data.SqlDbType.Int)
        oSqlParameters(3).Value = _IssueScratchCardPermitRequestInfo.intStageId

        oSqlParameters(4) = New SqlParameter("@intReasonID", Global.System.Data.SqlDbType.Int)
        If (_IssueScratchCardPermitRequestInfo.intReasonID = 0) Then
            oSqlParameters(4).Value = DBNull.Value
        Else
            oSqlParameters(4).Value = _IssueScratchCardPermitRequestInfo.intReasonID
        End If

        oSqlParameters(5) = New SqlParameter("@intAttendantID", Global.System.Data.SqlDbType.Int)
        oSqlParameters(5).Value = _IssueScratchCardPermitRequestInfo.intAttendantID

        oSqlParameters(6) = New SqlParameter("@intEventTypeId", Global.System.Data.SqlDbType.Int)
        oSqlParameters(6).Value = _IssueScratchCardPermitRequestInfo.intEventTypeId

        oSqlParameters(7) = New SqlParameter("@intEventDescId", Global.System.Data.SqlDbType.Int)
        oSqlParameters(7).Value = _IssueScratchCardPermitRequestInfo.intEventDescId

        oSqlParameters(8) = New SqlParameter("@bitOverrideAddressQuota", Global.System.Data.SqlDbType.Bit)
        ' The Boolean flag is sent as 1 or 0 for the Bit parameter.
        oSqlParameters(8).Value = IIf(_IssueScratchCardPermitRequestInfo.bitOverrideAddressQuota, 1, 0)

        oSqlParameters(9) = New SqlParameter("@intBookCount", Global.System.Data.SqlDbType.Int)
        oSqlParameters(9).Value = _IssueScratchCardPermitRequestInfo.intBookCount

        oSqlParameters(10) = New SqlParameter("@monSuggestedCost", Global.System.Data.SqlDbType.Money)
        oSqlParameters(10).Value = _IssueScratchCardPermitRequestInfo.monSuggestedCost

        oSqlParameters(11) = New SqlParameter("@int_ScratchCardTypeID", Global.System.Data.SqlDbType.Int)
        oSqlParameters(11).Value = _IssueScratchCardPermitRequestInfo.int_ScratchCardTypeID

        oSqlParameters(12) = New SqlParameter("@int_ScratchCardZoneID", Global.System.Data.SqlDbType.Int)
        oSqlParameters(12).Value = _IssueScratchCardPermitRequestInfo.int_ScratchCardZoneID

        oSqlParameters(13) = New SqlParameter("@ntxt_BookSeries", Global.System.Data.SqlDbType.NText)
        oSqlParameters(13).Value = _IssueScratchCardPermitRequestInfo.strBookSeries

        oSqlParameters(14) = New SqlParameter("@intContactID", Global.System.Data.SqlDbType.Int)
        oSqlParameters(14).Value = IIf(_IssueScratchCardPermitRequestInfo.intContactID = 0, DBNull.Value, _IssueScratchCardPermitRequestInfo.intContactID)

        oSqlParameters(15) = New SqlParameter("@pintOrganisationID", SqlDbType.Int)
        oSqlParameters(15).Value = IIf(_IssueScratchCardPermitRequestInfo.intOrganisationID = 0, DBNull.Value, _IssueScratchCardPermitRequestInfo.intOrganisationID)

        oSqlParameters(16) = New SqlParameter("@intCountIssuedToThisAddress", Global.System.Data.SqlDbType.Int)
        oSqlParameters(16).Value = Me.IssueScratchCardPermitRequestInfo.intCountIssuedToThisAddress

        oSqlParameters(17) = New SqlParameter("@nvLocaleId", Global.System.Data.SqlDbType.NVarChar, 10)
        oSqlParameters(17).Value = Me.IssueScratchCardPermitRequestInfo.nvLocaleId

        Try
            ' Only the first row is read. If the procedure returns no rows, ErrorCode,
            ' ErrorMessage and the sale ID all keep their previous values, so no "000" is set.
            Using oOutput As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_IssueScratchCardPermit]", oSqlParameters)
            If oOutput.HasRows Then
                oOutput.Read()
                _IssueScratchCardPermitResponseInfo.ErrorCode = "000"
                _IssueScratchCardPermitResponseInfo.ErrorMessage = CStr(oOutput("ResultMessage"))
                ' SalesId goes through CStr before parsing, so a NULL SalesId throws and is
                ' reported as "111" by the general catch.
                _IssueScratchCardPermitResponseInfo.intScratchCardSaleID = Int32.Parse(CStr(oOutput("SalesId")))
            End If
            End Using
        Catch ex As SqlException
            ' As in the payment path, the procedure signals conflicts through the message text:
            ' "001" and "002" map to short message keys rather than full sentences.
            Dim strErrrorCode As String = ex.Message

            If strErrrorCode = "001" Then
                _IssueScratchCardPermitResponseInfo.ErrorCode = "001"
                _IssueScratchCardPermitResponseInfo.ErrorMessage = "PermitRenewedByOtherUser"
            ElseIf strErrrorCode = "002" Then
                _IssueScratchCardPermitResponseInfo.ErrorCode = "002"
                _IssueScratchCardPermitResponseInfo.ErrorMessage = "PermitMovedToAnotherStage"
            Else
                _IssueScratchCardPermitResponseInfo.ErrorCode = CStr(ex.Number)
                _IssueScratchCardPermitResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _IssueScratchCardPermitResponseInfo.ErrorCode = "111"
            _IssueScratchCardPermitResponseInfo.ErrorMessage = ex.Message
        Finally
            oSqlParameters = Nothing
        End Try
    End Sub

    ' This code added to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only sets disposedValue; no other cleanup runs, and the disposing argument is not
        ' examined.
        disposedValue = True
    End Sub

    ' This code added to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
