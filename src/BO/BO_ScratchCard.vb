Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Namespace BO
Public Class BO_ScratchCard
    Implements IDisposable
    Private _ScratchCardRequestInfo As AddScratchCardRequestInfo
    Private _ScratchCardResponseInfo As AddScratchCardResponseInfo
    Private _PayScratchCardRequestInfo As PayScratchCardRequestInfo
    Private _PayScratchCardResponseInfo As PayScratchCardResponseInfo
    Public Sub New()
        _ScratchCardRequestInfo = New AddScratchCardRequestInfo
        _ScratchCardResponseInfo = New AddScratchCardResponseInfo
        _PayScratchCardRequestInfo = New PayScratchCardRequestInfo
        _PayScratchCardResponseInfo = New PayScratchCardResponseInfo
    End Sub
    Public Property PayScratchCardResponseInfo() As PayScratchCardResponseInfo
        Get
            Return _PayScratchCardResponseInfo
        End Get
        Set(ByVal Value As PayScratchCardResponseInfo)
            _PayScratchCardResponseInfo = Value
        End Set
    End Property
    Public Property PayScratchCardRequestInfo() As PayScratchCardRequestInfo
        Get
            Return _PayScratchCardRequestInfo
        End Get
        Set(ByVal Value As PayScratchCardRequestInfo)
            _PayScratchCardRequestInfo = Value
        End Set
    End Property
    Public Property scratchCardRequestInfo() As AddScratchCardRequestInfo
        Get
            Return _ScratchCardRequestInfo
        End Get
        Set(ByVal Value As AddScratchCardRequestInfo)
            _ScratchCardRequestInfo = Value
        End Set
    End Property
    Public Property scratchCardResponseInfo() As AddScratchCardResponseInfo
        Get
            Return _ScratchCardResponseInfo
        End Get
        Set(ByVal Value As AddScratchCardResponseInfo)
            _ScratchCardResponseInfo = Value
        End Set
    End Property
    Public Sub PayScratchCard()

        ' Indices 0 to 28 give 29 parameters. The same array is reused for both procedure calls,
        ' so only the operation, event ID, auth code and transaction reference slots change
        ' between them.
        Dim parArr(28) As SqlParameter

        parArr(0) = New SqlParameter("@int_ScratchCardSaleID", SqlDbType.Int)
        parArr(0).Value = _PayScratchCardRequestInfo.intScratchCardSaleID
        parArr(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        parArr(1).Value = _PayScratchCardRequestInfo.intAttendantID
        parArr(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        parArr(2).Value = _PayScratchCardRequestInfo.dtEventDateTime
        parArr(3) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' An empty string is sent as DBNull so the procedure sees NULL rather than ''. The same
        ' pattern repeats for each optional text field below. A Nothing value fails on .Equals,
        ' and the general Exception handler reports that as code 111.
        parArr(3).Value = IIf(_PayScratchCardRequestInfo.ntxtEventNotes.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.ntxtEventNotes)
        parArr(4) = New SqlParameter("@int_PaymentTypeID", SqlDbType.Int)
        parArr(4).Value = _PayScratchCardRequestInfo.intPaymentTypeID
        parArr(5) = New SqlParameter("@nv_CardNumber", SqlDbType.NVarChar, 20)
        parArr(5).Value = IIf(_PayScratchCardRequestInfo.nvCardNumber.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvCardNumber)
        parArr(6) = New SqlParameter("@nv_CardExpiryMonth", SqlDbType.NVarChar, 2)
        parArr(6).Value = IIf(_PayScratchCardRequestInfo.nvCardExpiryMonth.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvCardExpiryMonth)
        parArr(7) = New SqlParameter("@nv_CardExpiryYear", SqlDbType.NVarChar, 4)
        parArr(7).Value = IIf(_PayScratchCardRequestInfo.nvCardExpiryYear.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvCardExpiryYear)
        parArr(8) = New SqlParameter("@nv_CardPin", SqlDbType.NVarChar, 10)
        parArr(8).Value = IIf(_PayScratchCardRequestInfo.nvCardPin.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvCardPin)
        parArr(9) = New SqlParameter("@nv_CardSecurityNumber", SqlDbType.NVarChar, 10)
        parArr(9).Value = IIf(_PayScratchCardRequestInfo.nvCardSecurityNumber.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvCardSecurityNumber)
        parArr(10) = New SqlParameter("@int_CardTypeID", SqlDbType.Int)
        ' A card type ID of 0 is treated as not supplied and is sent as NULL.
        parArr(10).Value = IIf(_PayScratchCardRequestInfo.intCardTypeID = 0, DBNull.Value, _PayScratchCardRequestInfo.intCardTypeID)
        parArr(11) = New SqlParameter("@nv_ReceiptNumber", SqlDbType.NVarChar, 20)
        parArr(11).Value = IIf(_PayScratchCardRequestInfo.nvReceiptNumber.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvReceiptNumber)
        parArr(12) = New SqlParameter("@nv_ChequeNumber", SqlDbType.NVarChar, 20)
        parArr(12).Value = IIf(_PayScratchCardRequestInfo.nvChequeNumber.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvChequeNumber)
        parArr(13) = New SqlParameter("@nv_ContactName", SqlDbType.NVarChar, 70)
        parArr(13).Value = IIf(_PayScratchCardRequestInfo.nvContactName.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvContactName)
        parArr(14) = New SqlParameter("@nv_PayeeName", SqlDbType.NVarChar, 70)
        parArr(14).Value = IIf(_PayScratchCardRequestInfo.nvPayeeName.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvPayeeName)
        parArr(15) = New SqlParameter("@nv_PayeeAddress", SqlDbType.NVarChar, 120)
        parArr(15).Value = IIf(_PayScratchCardRequestInfo.nvPayeeAddress.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvPayeeAddress)
        parArr(16) = New SqlParameter("@nv_VoucherSerialNo", SqlDbType.NVarChar, 50)
        parArr(16).Value = IIf(_PayScratchCardRequestInfo.nvVoucherSerialNo.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvVoucherSerialNo)
        parArr(17) = New SqlParameter("@nv_VoucherPinNo", SqlDbType.NVarChar, 20)
        parArr(17).Value = IIf(_PayScratchCardRequestInfo.nvVoucherPinNo.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvVoucherPinNo)
        parArr(18) = New SqlParameter("@bit_SMSforDriver", SqlDbType.Bit)
        parArr(18).Value = _PayScratchCardRequestInfo.bitSMSforDriver
        parArr(19) = New SqlParameter("@nv_SMSNumber", SqlDbType.NVarChar, 50)
        parArr(19).Value = IIf(_PayScratchCardRequestInfo.nvSMSNumber.Equals(String.Empty), DBNull.Value, _PayScratchCardRequestInfo.nvSMSNumber)
        parArr(20) = New SqlParameter("@mon_TotalCost", SqlDbType.Money)
        parArr(20).Value = _PayScratchCardRequestInfo.monTotalCost
        ' The two display values are sent as given, without the empty-to-NULL conversion, so an
        ' empty string reaches the procedure as ''.
        parArr(21) = New SqlParameter("@mon_TotalCost_Display", SqlDbType.NVarChar, 20)
        parArr(21).Value = _PayScratchCardRequestInfo.monTotalCostDisplay
        parArr(22) = New SqlParameter("@nv_CardExpiryMonth_Display", SqlDbType.NVarChar, 20)
        parArr(22).Value = _PayScratchCardRequestInfo.nvCardExpiryMonthDisplay
        parArr(23) = New SqlParameter("@int_StageID", SqlDbType.Int)
        parArr(23).Value = _PayScratchCardRequestInfo.intStageID
        ' The operation value is set inside the Try just before each call, because it selects
        ' which branch of the procedure runs.
        parArr(24) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 100)
        ' The event ID is 0 for the first call. The second call overwrites it with the ID returned
        ' by the first.
        parArr(25) = New SqlParameter("@intEventID", SqlDbType.Int)
        parArr(25).Value = 0
        parArr(26) = New SqlParameter("@nv_AuthCode", SqlDbType.NVarChar, 50)
        parArr(27) = New SqlParameter("@nv_TRef", SqlDbType.NVarChar, 50)
        ' For type 5 the caller supplies the auth code up front. For every other type both slots
        ' start as NULL, and for type 2 they are overwritten with the gateway's values before the
        ' payment entry.
        If _PayScratchCardRequestInfo.intPaymentTypeID = 5 Then 'Card Payments
            parArr(26).Value = _PayScratchCardRequestInfo.nvAuthCode
            parArr(27).Value = DBNull.Value
        Else
            parArr(26).Value = DBNull.Value
            parArr(27).Value = DBNull.Value
        End If
        parArr(28) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 20)
        parArr(28).Value = _PayScratchCardRequestInfo.nvLocaleID
        Try
            Dim strMessageResponse As String = String.Empty
            Dim intErrorCode As Integer = 0
            Dim strAuthCode As String = String.Empty
            Dim strTransactionRef As String = String.Empty
            Dim strErrorMessage As String = String.Empty
            Dim lngTransactionEventID As Long = 0

            parArr(24).Value = "PayScratchCardEventEntry"
            ' The event entry's scalar result is converted with CInt. A DBNull or non-numeric
            ' result throws, and the handlers below report it, so no payment entry is attempted.
            lngTransactionEventID = CInt(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayScratchCard]", parArr))
            ' Every payment type except 2 is recorded directly, with no gateway call. The
            ' procedure's scalar result becomes the response message.
            If _PayScratchCardRequestInfo.intPaymentTypeID <> 2 Then
                parArr(24).Value = "PayScratchCardPaymentEntry"
                parArr(25).Value = lngTransactionEventID
                strErrorMessage = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayScratchCard]", parArr)

                _PayScratchCardResponseInfo.ErrorCode = "000"
                _PayScratchCardResponseInfo.ErrorMessage = strErrorMessage
            Else
                ' The gateway is charged only after the event entry exists, so the event ID is
                ' ready to link the payment. On rejection the method exits with the gateway's
                ' code, such as 9000 when no response arrived. The event entry then stays without
                ' a payment entry.
                If Not ProcessPayment(intErrorCode, strMessageResponse, strAuthCode, strTransactionRef) Then
                    ' Response code returned is not 2000. Reject the payment process.
                    _PayScratchCardResponseInfo.ErrorCode = intErrorCode.ToString
                    _PayScratchCardResponseInfo.ErrorMessage = "This transaction has been rejected by payment processor: " & strMessageResponse
                    Exit Sub
                End If
                parArr(24).Value = "PayScratchCardPaymentEntry"
                parArr(25).Value = lngTransactionEventID
                ' The gateway's auth code and transaction reference replace the NULLs set earlier,
                ' so they are stored with the payment.
                parArr(26).Value = strAuthCode
                parArr(27).Value = strTransactionRef
                strErrorMessage = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayScratchCard]", parArr)

                _PayScratchCardResponseInfo.ErrorCode = "000"
                _PayScratchCardResponseInfo.ErrorMessage = strErrorMessage
            End If
        Catch ex As SqlException
            ' This matches on the exception message text, not its number. A procedure error whose
            ' message is exactly "001" gets a fixed explanatory message. Any other SQL error
            ' passes its number and text through.
            Select Case ex.Message
                Case "001"
                    _PayScratchCardResponseInfo.ErrorCode = "001"
                    _PayScratchCardResponseInfo.ErrorMessage = "This action is not now permitted on this Permit as another user has moved it into a state where this action is not permitted."
                Case Else
                    _PayScratchCardResponseInfo.ErrorCode = ex.Number.ToString
                    _PayScratchCardResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch e As Exception
            ' Any non-SQL failure is reported as 111 with the exception message. Examples are a
            ' Nothing request string, a failed conversion, or a parse error from GetRequestInfo.
            _PayScratchCardResponseInfo.ErrorCode = "111"
            _PayScratchCardResponseInfo.ErrorMessage = e.Message
        Finally
            parArr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends the charge through the gateway library and reports back through ByRef arguments. On
    ''' response code 2000 it returns True with the auth code and transaction reference. Otherwise
    ''' it returns False with a response code and its looked-up message. intResponseCode is left
    ''' unchanged on success, so callers read it only after False.
    ''' </summary>
    Private Function ProcessPayment(ByRef intResponseCode As Integer, ByRef strMessage As String, ByRef strAuthCode As String, ByRef strTransactionRef As String) As Boolean
        ' GetRequestInfo runs outside the Try below. Its configuration and date parsing errors
        ' therefore propagate to PayScratchCard instead of being logged as a contact failure.
        Dim objRequestInfo As PayservePaymentIntegration.RequestInfo = GetRequestInfo()
        Dim objResponseInfo As PayservePaymentIntegration.ResponseInfo = Nothing
        Dim blnSuccessfulContact As Boolean = False
        ' Any exception while creating the core object or sending the request is traced with the
        ' client reference. It is then treated as no contact rather than propagated.
        Try
            Dim objCore As New PayservePaymentIntegration.PayserveThirdPartyCore()
            objResponseInfo = objCore.Request(objRequestInfo)
            blnSuccessfulContact = True
        Catch ex As Exception
            System.Diagnostics.Trace.TraceError("Payment gateway request failed for client reference " & objRequestInfo.ClientReference & ": " & ex.ToString())
        End Try

        If Not blnSuccessfulContact Then
            ' Code 9000 is reported when no response was received. Its text comes from the
            ' library's message table, the same way as any other code.
            intResponseCode = 9000
            strMessage = PayservePaymentIntegration.PayServeEnums.ResponseCodeMessages(intResponseCode).ToString()
            Return False
        End If

        ' The response code is parsed with Integer.Parse outside any Try here. A non-numeric code
        ' throws to the caller, where PayScratchCard's general handler reports 111.
        If (Integer.Parse(objResponseInfo.PayServeResponseObject.ResponseCode) = 2000) Then
            strAuthCode = objResponseInfo.AuthCode
            strTransactionRef = objResponseInfo.TransactionReference
            strMessage = String.Empty
            Return True
        Else
            ' The failing code is passed back so PayScratchCard can report it as ErrorCode,
            ' alongside the message looked up for the same code.
            intResponseCode = objResponseInfo.PayServeResponseObject.ResponseCode
            strMessage = PayservePaymentIntegration.PayServeEnums.ResponseCodeMessages(intResponseCode).ToString()
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds the gateway request from the pay request. It copies payee name and address, amount
    ''' and the current time, then maps the currency, card scheme, card number, expiry and start
    ''' dates, issue number, client reference and a configured version.
    ''' </summary>
    Private Function GetRequestInfo() As PayservePaymentIntegration.RequestInfo
        Dim objRequestInfo As PayservePaymentIntegration.RequestInfo = New PayservePaymentIntegration.RequestInfo()
        objRequestInfo.CustomerName = _PayScratchCardRequestInfo.nvPayeeName
        objRequestInfo.LocationName = _PayScratchCardRequestInfo.nvPayeeAddress

        objRequestInfo.ApacsMessageType = PayservePaymentIntegration.PayServeEnums.ApacsMessageType._B2
        objRequestInfo.Amount = _PayScratchCardRequestInfo.monTotalCost
        objRequestInfo.TransactionDate = DateTime.Now

        ' The currency text is trimmed and compared with each enum name once underscores are
        ' removed, so "GBP" matches _GBP. The comparison is case-sensitive, so "gbp" falls to the
        ' default branch. The default parses the DefaultCurrencyCode app setting as an integer,
        ' and throws if the setting is missing or non-numeric.
        Dim strCurrencyCode As String
        strCurrencyCode = _PayScratchCardRequestInfo.nvCurrencyCode.Trim()
        If (strCurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._GBP.ToString().Replace("_", String.Empty).ToString()) Then
            objRequestInfo.CurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._GBP
        ElseIf (strCurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._EUR.ToString().Replace("_", String.Empty).ToString()) Then
            objRequestInfo.CurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._EUR
        ElseIf (strCurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._USD.ToString().Replace("_", String.Empty).ToString()) Then
            objRequestInfo.CurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._USD
        Else
            objRequestInfo.CurrencyCode = Integer.Parse(System.Configuration.ConfigurationManager.AppSettings.Item("DefaultCurrencyCode").ToString())
        End If

        ' Card type names are lowercased before matching, so "VISA" and "Visa" both map to Visa. A
        ' name that matches no assigning branch leaves SchemeType as the new request object
        ' created it. A Nothing card type throws here.
        Dim strCardType As String = _PayScratchCardRequestInfo.nvCardType.ToLower()
        If (strCardType = "visa") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Visa
        ElseIf (strCardType = "amex") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.American_Express
        ElseIf (strCardType = "diners club / carte blanche") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Diners_Club
        ElseIf (strCardType = "discover") Then

        ElseIf (strCardType = "enroute") Then

        ElseIf (strCardType = "jcb") Then

        ElseIf (strCardType = "mastercard") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Mastercard
        ElseIf (strCardType = "switch / maestro") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Maestro_International
        ElseIf (strCardType = "solo") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Solo
        ElseIf (strCardType = "corporate visa credit") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Corporate_Visa_Credit
        ElseIf (strCardType = "visa delta") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Visa_Delta
        ElseIf (strCardType = "maestro domestic") Then
            objRequestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Maestro_Domestic
        End If

        objRequestInfo.PAN = _PayScratchCardRequestInfo.nvCardNumber
        ' Expiry becomes the first day of the given month. Both parts are parsed as integers, and
        ' a month outside 1 to 12, or text that is not a number, throws.
        Dim dtExpirDate As DateTime = New DateTime(Integer.Parse(_PayScratchCardRequestInfo.nvCardExpiryYear), Integer.Parse(_PayScratchCardRequestInfo.nvCardExpiryMonth), 1)
        objRequestInfo.ExpiryDate = dtExpirDate
        ' The start date is built only when a start month is given. DateTime is a value type, so
        ' reusing the variable does not change the expiry already copied into the request.
        If Not String.Equals(_PayScratchCardRequestInfo.nvStartDateMonth, String.Empty) Then
            dtExpirDate = New DateTime(Integer.Parse(_PayScratchCardRequestInfo.nvStartDateYear), Integer.Parse(_PayScratchCardRequestInfo.nvStartDateMonth), 1)
            objRequestInfo.StartDate = dtExpirDate
        End If

        If _PayScratchCardRequestInfo.intIssueNumber <> 0 Then
            objRequestInfo.IssueNumber = _PayScratchCardRequestInfo.intIssueNumber
        Else
            objRequestInfo.IssueNumber = 0
        End If

        objRequestInfo.ClientReference = _PayScratchCardRequestInfo.nvUserRef

        ' The Version app setting selects the protocol version, with 0 and 1 mapped to the two
        ' enum values. Any other integer leaves Versions unset, and a missing or non-numeric
        ' setting throws.
        Dim intVersion As Integer = Integer.Parse(System.Configuration.ConfigurationManager.AppSettings.Item("Version").ToString())
        If intVersion = 0 Then
            objRequestInfo.Versions = PayservePaymentIntegration.PayServeEnums.Versions._00
        ElseIf intVersion = 1 Then
            objRequestInfo.Versions = PayservePaymentIntegration.PayServeEnums.Versions._01
        End If

        Return objRequestInfo
    End Function
    ''' <summary>
    ''' Creates a scratch card sale with a single stored procedure call. The procedure returns one
    ''' string holding the new sale ID and a message separated by "~". For example, "42~Saved" sets
    ''' intSaleID to 42, ErrorMessage to "Saved" and ErrorCode to "000". Unlike PayScratchCard, only
    ''' SqlException is caught here, so parsing failures reach the caller.
    ''' </summary>
    Public Sub AddScratchCard()

        Dim parArr(17) As SqlParameter

        parArr(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        parArr(0).Value = _ScratchCardRequestInfo.intAttendantID
        parArr(1) = New SqlParameter("@intStageId", SqlDbType.Int)
        parArr(1).Value = _ScratchCardRequestInfo.intStageID
        parArr(2) = New SqlParameter("@dtDateIssued", SqlDbType.DateTime)
        parArr(2).Value = _ScratchCardRequestInfo.dtDateIssued
        parArr(3) = New SqlParameter("@ntxtNotes", SqlDbType.NText)
        ' Notes are sent exactly as given. There is no empty-to-NULL conversion here, unlike the
        ' text fields in PayScratchCard.
        parArr(3).Value = _ScratchCardRequestInfo.ntxtNotes
        parArr(4) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 is treated as not supplied and is sent as NULL.
        parArr(4).Value = IIf(_ScratchCardRequestInfo.intReasonId = 0, DBNull.Value, _ScratchCardRequestInfo.intReasonId)
        parArr(5) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 20)
        parArr(5).Value = _ScratchCardRequestInfo.nvLocaleID
        parArr(6) = New SqlParameter("@strOperation", SqlDbType.NVarChar, 100)
        ' The caller chooses the procedure's operation here, whereas PayScratchCard sets its
        ' operation values itself.
        parArr(6).Value = _ScratchCardRequestInfo.strOperation
        parArr(7) = New SqlParameter("@intNumberofBooks", SqlDbType.Int)
        parArr(7).Value = _ScratchCardRequestInfo.intNoOfBooks
        parArr(8) = New SqlParameter("@nvName", SqlDbType.NVarChar, 1000)
        parArr(8).Value = _ScratchCardRequestInfo.nvName

        parArr(9) = New SqlParameter("@intScratchCardTypeID", SqlDbType.Int)
        parArr(9).Value = _ScratchCardRequestInfo.ScratchTypeId
        parArr(10) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        parArr(10).Value = _ScratchCardRequestInfo.intOrganisationID
        parArr(11) = New SqlParameter("@intContactID", SqlDbType.Int)
        parArr(11).Value = _ScratchCardRequestInfo.intContactID
        parArr(12) = New SqlParameter("@isPaid", SqlDbType.Int)
        parArr(12).Value = _ScratchCardRequestInfo.isPaid
        parArr(13) = New SqlParameter("@monBalance", SqlDbType.Decimal)
        parArr(13).Value = _ScratchCardRequestInfo.monBalance
        parArr(14) = New SqlParameter("@monTotal", SqlDbType.Decimal)
        parArr(14).Value = _ScratchCardRequestInfo.monTotal
        parArr(15) = New SqlParameter("@nvScratchCardBooks", SqlDbType.NVarChar, 1000)
        parArr(15).Value = _ScratchCardRequestInfo.nvScratchCardBooks
        parArr(16) = New SqlParameter("@nvScratchSalesNumber", SqlDbType.NVarChar, 50)
        parArr(16).Value = _ScratchCardRequestInfo.nvScratchSalesNumber
        parArr(17) = New SqlParameter("@nvDocumentList", SqlDbType.NVarChar, 200)
        parArr(17).Value = _ScratchCardRequestInfo.nvDocumentList

        Try

            ' If the result has no "~", index 1 is out of range. If the first part is not numeric,
            ' Integer.Parse fails. Either exception escapes the method because only SqlException
            ' is handled.
            Dim varSaleID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddScratchCard]", parArr)
            Dim intSaleID As Integer = Integer.Parse(varSaleID.Split(Chr(126))(0))
            Dim strErrorMessage As String = varSaleID.Split(Chr(126))(1).ToString
            scratchCardResponseInfo.ErrorCode = "000"
            scratchCardResponseInfo.ErrorMessage = strErrorMessage
            scratchCardResponseInfo.intSaleID = intSaleID
            _ScratchCardResponseInfo.intSaleID = intSaleID

        Catch ex As SqlException
            ' SQL error messages are split on "|". When the part before the first pipe is "002",
            ' the part after it becomes the message, so "002|text" gives code 002 with "text". A
            ' bare "002" with no pipe makes mCode(1) out of range inside this handler. Other
            ' messages are matched whole against "001" and "100", which get fixed message keys.
            ' Anything else passes through the SQL error number and full message.
            Dim mCode As String() = ex.Message.Split(Chr(124))
            Dim fError As String
            If mCode(0) = "002" Then
                fError = "002"
            Else
                fError = ex.Message
            End If
            Select Case fError
                Case "001"
                    scratchCardResponseInfo.ErrorCode = "001"
                    scratchCardResponseInfo.ErrorMessage = "ActionNotPermitted"
                Case "100"
                    scratchCardResponseInfo.ErrorCode = "100"
                    scratchCardResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                Case "002"
                    scratchCardResponseInfo.ErrorCode = "002"
                    scratchCardResponseInfo.ErrorMessage = mCode(1)
                Case Else
                    scratchCardResponseInfo.ErrorCode = ex.Number.ToString
                    scratchCardResponseInfo.ErrorMessage = ex.Message
            End Select
        Finally
            parArr = Nothing
        End Try
    End Sub

#Region "IDisposable Support"

    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only records that disposal happened. The class holds only plain request and response
        ' objects, and the disposing flag is not read.
        disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
End Namespace
