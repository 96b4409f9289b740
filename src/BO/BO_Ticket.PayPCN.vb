Imports System.Configuration
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable
#Region "Private Properties"
#End Region
    Sub payPCN()
        ' The upper bound of 42 gives 43 slots, and each index from 0 to 42 is filled below, so a
        ' new parameter needs a higher bound. Every parameter is built before the Try. A Nothing
        ' in any string field checked with .Equals therefore throws NullReferenceException to the
        ' caller instead of becoming "111".
        Dim mySqlParameters(42) As SqlParameter
        mySqlParameters(0) = New SqlParameter("@int_TicketID", Data.SqlDbType.BigInt)
        mySqlParameters(0).Value = _payPCNRequestInfo.intTicketID
        mySqlParameters(1) = New SqlParameter("@int_AttendantID", Data.SqlDbType.Int)
        mySqlParameters(1).Value = _payPCNRequestInfo.intAttendantID
        mySqlParameters(2) = New SqlParameter("@dt_EventDateTime", Data.SqlDbType.DateTime)
        mySqlParameters(2).Value = _payPCNRequestInfo.dtEventDateTime
        mySqlParameters(3) = New SqlParameter("@ntxt_EventNotes", Data.SqlDbType.NText)
        ' Empty notes are sent as NULL, not ''. The optional NVarChar fields below follow the same
        ' empty-to-NULL rule.
        mySqlParameters(3).Value = IIf(_payPCNRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.ntxtEventNotes)
        mySqlParameters(4) = New SqlParameter("@int_StageID", Data.SqlDbType.Int)
        mySqlParameters(4).Value = _payPCNRequestInfo.intStageID
        mySqlParameters(5) = New SqlParameter("@int_PaymentTypeID", Data.SqlDbType.Int)
        mySqlParameters(5).Value = _payPCNRequestInfo.intPaymentTypeID
        mySqlParameters(6) = New SqlParameter("@nv_CardNumber", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(6).Value = IIf(_payPCNRequestInfo.nvCardNumber.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvCardNumber)
        mySqlParameters(7) = New SqlParameter("@nv_CardExpiryMonth", Data.SqlDbType.NVarChar, 2)
        mySqlParameters(7).Value = IIf(_payPCNRequestInfo.nvCardExpiryMonth.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvCardExpiryMonth)
        mySqlParameters(8) = New SqlParameter("@nv_CardExpiryYear", Data.SqlDbType.NVarChar, 4)
        mySqlParameters(8).Value = IIf(_payPCNRequestInfo.nvCardExpiryYear.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvCardExpiryYear)
        mySqlParameters(9) = New SqlParameter("@nv_CardPin", Data.SqlDbType.NVarChar, 10)
        mySqlParameters(9).Value = IIf(_payPCNRequestInfo.nvCardPin.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvCardPin)
        mySqlParameters(10) = New SqlParameter("@nv_CardSecurityNumber", Data.SqlDbType.NVarChar, 10)
        mySqlParameters(10).Value = IIf(_payPCNRequestInfo.nvCardSecurityNumber.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvCardSecurityNumber)
        mySqlParameters(11) = New SqlParameter("@int_CardTypeID", Data.SqlDbType.Int)
        ' A card type ID of 0 is sent as NULL, so a request without a card type stores no card
        ' type.
        mySqlParameters(11).Value = IIf(_payPCNRequestInfo.intCardTypeID = 0, Convert.DBNull, _payPCNRequestInfo.intCardTypeID)
        mySqlParameters(12) = New SqlParameter("@nv_ReceiptNumber", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(12).Value = IIf(_payPCNRequestInfo.nvReceiptNumber.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvReceiptNumber)
        mySqlParameters(13) = New SqlParameter("@nv_ChequeNumber", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(13).Value = IIf(_payPCNRequestInfo.nvChequeNumber.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvChequeNumber)
        mySqlParameters(14) = New SqlParameter("@mon_PaymentTotal", Data.SqlDbType.Money)
        mySqlParameters(14).Value = _payPCNRequestInfo.monPaymentTotal
        mySqlParameters(15) = New SqlParameter("@nv_ContactName", Data.SqlDbType.NVarChar, 70)
        mySqlParameters(15).Value = IIf(_payPCNRequestInfo.nvContactName.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvContactName)
        mySqlParameters(16) = New SqlParameter("@nv_PayeeName", Data.SqlDbType.NVarChar, 70)
        mySqlParameters(16).Value = IIf(_payPCNRequestInfo.nvPayeeName.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvPayeeName)
        mySqlParameters(17) = New SqlParameter("@nv_PayeeAddress", Data.SqlDbType.NVarChar, 120)
        mySqlParameters(17).Value = IIf(_payPCNRequestInfo.nvPayeeAddress.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvPayeeAddress)
        mySqlParameters(18) = New SqlParameter("@nv_VoucherSerialNo", Data.SqlDbType.NVarChar, 50)
        mySqlParameters(18).Value = IIf(_payPCNRequestInfo.nvVoucherSerialNo.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvVoucherSerialNo)
        mySqlParameters(19) = New SqlParameter("@nv_VoucherPinNo", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(19).Value = IIf(_payPCNRequestInfo.nvVoucherPinNo.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvVoucherPinNo)
        mySqlParameters(20) = New SqlParameter("@bit_SMSforDriver", Data.SqlDbType.Bit)
        mySqlParameters(20).Value = _payPCNRequestInfo.bitSMSforDriver
        mySqlParameters(21) = New SqlParameter("@nv_SMSNumber", Data.SqlDbType.NVarChar, 50)
        mySqlParameters(21).Value = IIf(_payPCNRequestInfo.nvSMSNumber.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvSMSNumber)
        mySqlParameters(22) = New SqlParameter("@mon_BalanceOutstanding", Data.SqlDbType.Money)
        mySqlParameters(22).Value = _payPCNRequestInfo.monBalanceOutstanding
        ' The _Display values are sent as text of up to 20 characters without the empty-to-NULL
        ' rule, so an empty string reaches the procedure as ''.
        mySqlParameters(23) = New SqlParameter("@mon_PaymentTotal_Display", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(23).Value = _payPCNRequestInfo.monPaymentTotalDisplay
        mySqlParameters(24) = New SqlParameter("@mon_AmountOwed_Display", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(24).Value = _payPCNRequestInfo.monAmountOwedDisplay
        mySqlParameters(25) = New SqlParameter("@mon_AmountPaidToDate_Display", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(25).Value = _payPCNRequestInfo.monAmountPaidToDateDisplay
        mySqlParameters(26) = New SqlParameter("@nv_CardExpiryMonth_Display", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(26).Value = _payPCNRequestInfo.nvCardExpiryMonthDisplay
        ' @nv_Operation gets no value here. It is set before each call to choose which step the
        ' procedure runs.
        mySqlParameters(27) = New SqlParameter("@nv_Operation", Data.SqlDbType.NVarChar, 100)
        ' @intEventID and @intgRemovalEventID start at 0 for the first call and are overwritten
        ' with the IDs it returns before the second call. Indexes 29 to 31 are filled out of
        ' order, which is harmless because a stored procedure binds parameters by name.
        mySqlParameters(28) = New SqlParameter("@intEventID", Data.SqlDbType.Int)
        mySqlParameters(28).Value = 0
        mySqlParameters(31) = New SqlParameter("@intgRemovalEventID", Data.SqlDbType.Int)
        mySqlParameters(31).Value = 0
        mySqlParameters(29) = New SqlParameter("@nv_AuthCode", Data.SqlDbType.NVarChar, 50)
        mySqlParameters(30) = New SqlParameter("@nv_TRef", Data.SqlDbType.NVarChar, 50)
        mySqlParameters(32) = New SqlParameter("@intEventTypeID", Data.SqlDbType.Int)
        mySqlParameters(32).Value = _payPCNRequestInfo.intEventTypeID
        mySqlParameters(33) = New SqlParameter("@intEventDescID", Data.SqlDbType.Int)
        mySqlParameters(33).Value = _payPCNRequestInfo.intEventDescID
        mySqlParameters(34) = New SqlParameter("@nvStatus", Data.SqlDbType.NVarChar, 20)
        mySqlParameters(34).Value = _payPCNRequestInfo.nvStatus
        mySqlParameters(35) = New SqlParameter("@nvDesc", Data.SqlDbType.NVarChar, 1000)
        mySqlParameters(35).Value = _payPCNRequestInfo.nvDesc
        mySqlParameters(36) = New SqlParameter("@bitPayment", Data.SqlDbType.Bit)
        mySqlParameters(36).Value = _payPCNRequestInfo.bitPayment
        mySqlParameters(37) = New SqlParameter("@intNextStage", Data.SqlDbType.Int)
        mySqlParameters(37).Value = _payPCNRequestInfo.intNextStage
        mySqlParameters(38) = New SqlParameter("@bitSaveStage", Data.SqlDbType.Bit)
        mySqlParameters(38).Value = _payPCNRequestInfo.bitSaveStage
        mySqlParameters(39) = New SqlParameter("@intOperationID", Data.SqlDbType.Int)
        mySqlParameters(39).Value = _payPCNRequestInfo.intOperationID
        mySqlParameters(40) = New SqlParameter("@nvSPOperationID", Data.SqlDbType.NVarChar, 100)
        mySqlParameters(40).Value = _payPCNRequestInfo.nvSPOperationID
        mySqlParameters(41) = New SqlParameter("@nvLocaleId", Data.SqlDbType.NVarChar, 10)
        mySqlParameters(41).Value = _payPCNRequestInfo.nvLocaleID
        mySqlParameters(42) = New SqlParameter("@dtPaymentDate", Data.SqlDbType.DateTime)
        mySqlParameters(42).Value = _payPCNRequestInfo.dtPaymentDate
        ' Auth code and transaction reference are the only fields checked for Nothing first, so
        ' they may be left unset. Both Nothing and empty send NULL. On the card path the gateway's
        ' values overwrite them.
        If IsNothing(_payPCNRequestInfo.nvAuthCode) Then
            mySqlParameters(29).Value = Convert.DBNull
        Else
            mySqlParameters(29).Value = IIf(_payPCNRequestInfo.nvAuthCode.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvAuthCode)
        End If
        If IsNothing(_payPCNRequestInfo.nvTransactionRef) Then
            mySqlParameters(30).Value = Convert.DBNull
        Else
            mySqlParameters(30).Value = IIf(IsNothing(_payPCNRequestInfo.nvTransactionRef) Or _payPCNRequestInfo.nvTransactionRef.Equals(String.Empty), Convert.DBNull, _payPCNRequestInfo.nvTransactionRef)
        End If
        Try
            Dim strMessage As String = String.Empty
            Dim intResponseCode As Integer = 0
            Dim strAuthCode As String = String.Empty
            Dim strTransactionRef As String = String.Empty
            Dim strErrorMessage As String = String.Empty
            ' Step 1: Insert Event Entry
            Dim dataReader As SqlDataReader
            Dim intPaymentEventID As Long = 0
            Dim intgRemovalEventID As Integer = 0
            Dim intCount As Integer = 0

            ' Step one runs under this operation name. The reader is read for one row holding the
            ' new payment event ID and removal event ID.
            mySqlParameters(27).Value = "payPCNEventEntry"

            dataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPCN]", mySqlParameters)

            ' If there is no row, both IDs stay 0. The second call then sends 0 as the payment
            ' event ID and NULL as the removal ID.
            If Not IsNothing(dataReader) Then
                If dataReader.HasRows Then
                    dataReader.Read()
                    ' Each column value is converted to text and parsed as a 32-bit integer. A
                    ' value that does not parse throws and is reported as "111".
                    intPaymentEventID = Int32.Parse(dataReader("intPaymentEventID"))
                    intgRemovalEventID = Int32.Parse(dataReader("intgRemovalEventID"))
                End If
            End If

            dataReader.Close()
            dataReader = Nothing

            ' Any payment type other than card records the payment at once, with no gateway call.
            If Not _payPCNRequestInfo.intPaymentTypeID = 2 Then ' 2 - Card

                mySqlParameters(27).Value = "payPCNPaymentEntry"
                mySqlParameters(28).Value = intPaymentEventID
                ' A removal event ID of 0 is sent as NULL, and any other value is passed through.
                ' The same rule is repeated on both card paths.
                mySqlParameters(31).Value = IIf(intgRemovalEventID = 0, DBNull.Value, intgRemovalEventID)
                ' On success ErrorMessage holds the procedure's scalar result, not an error text,
                ' so callers must check ErrorCode first.
                strErrorMessage = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPCN]", mySqlParameters)
                _payPCNResponseInfo.ErrorCode = "000"
                _payPCNResponseInfo.ErrorMessage = strErrorMessage

            Else

                Using objBOPayment As New BO_Payment
                    ' The card type symbol is looked up before either gateway path is chosen.
                    ' GetRequestInfo maps it, lowercased, to a scheme type.
                    _payPCNRequestInfo.nvCardType = objBOPayment.getCartTypeSymbolByID(_payPCNRequestInfo.intCardTypeID)
                End Using

                ' Only the setting "PayServe" takes the first branch. Any other value, including a
                ' missing setting, goes to Case Else.
                Select Case ConfigurationManager.AppSettings("ProcessorName")

                    Case "PayServe"

                        ' ProcessPayment fills the four ByRef variables. The auth code and
                        ' reference are used only when it returns True.
                        If ProcessPayment(intResponseCode, strMessage, strAuthCode, strTransactionRef) Then

                            mySqlParameters(27).Value = "payPCNPaymentEntry"
                            mySqlParameters(28).Value = intPaymentEventID
                            mySqlParameters(31).Value = IIf(intgRemovalEventID = 0, DBNull.Value, intgRemovalEventID)
                            ' The gateway's auth code and reference replace whatever the request
                            ' supplied for @nv_AuthCode and @nv_TRef.
                            mySqlParameters(29).Value = strAuthCode
                            mySqlParameters(30).Value = strTransactionRef
                            strErrorMessage = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPCN]", mySqlParameters)
                            _payPCNResponseInfo.ErrorCode = "000"
                            _payPCNResponseInfo.ErrorMessage = strErrorMessage

                        Else
                            ' On a decline this method makes no further database call, so the
                            ' event written in step one is left as it is. The code is the
                            ' gateway's response code or 9000, and the message is "e" followed by
                            ' that code.
                            _payPCNResponseInfo.ErrorCode = intResponseCode.ToString
                            _payPCNResponseInfo.ErrorMessage = strMessage
                        End If

                    Case Else

                        ' When this returns False the method stops with "110" before any gateway
                        ' request. Step one has already run by then.
                        If Not getPaymentInformationByProcessorName(0) Then
                            _payPCNResponseInfo.ErrorCode = "110"
                            _payPCNResponseInfo.ErrorMessage = "Please fill up all necessary Payment details."
                            Exit Sub
                        End If

                        ' A ResultCode of 0 counts as approval. Any other code is copied into
                        ' ErrorCode along with the gateway's result message.
                        Dim Response As RealexPayments.RealAuth.TransactionResponse = sampleQuickAuth(Me.payPCNRequestInfo)
                        If Response.ResultCode = 0 Then
                            mySqlParameters(27).Value = "payPCNPaymentEntry"
                            mySqlParameters(28).Value = intPaymentEventID
                            mySqlParameters(31).Value = IIf(intgRemovalEventID = 0, DBNull.Value, intgRemovalEventID)
                            mySqlParameters(29).Value = Response.ResultAuthCode
                            ' The PAS reference is stored in @nv_TRef as the transaction
                            ' reference.
                            mySqlParameters(30).Value = Response.ResultPASRef

                            strErrorMessage = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPCN]", mySqlParameters)
                            _payPCNResponseInfo.ErrorCode = "000"
                            _payPCNResponseInfo.ErrorMessage = strErrorMessage
                        Else
                            _payPCNResponseInfo.ErrorCode = Response.ResultCode
                            _payPCNResponseInfo.ErrorMessage = Response.ResultMessage
                        End If

                End Select
            End If
        Catch ex As SqlException
            ' As in the other ticket actions, the procedure reports a conflict by raising an error
            ' whose whole message is "001", "002" or "100". The match is therefore on Message, not
            ' Number. Here "001" means the ticket changed state, and "002" means its balance
            ' changed.
            Dim myKey As String = ex.Message
            Select Case myKey
                Case "001"
                    _payPCNResponseInfo.ErrorCode = "001"
                    _payPCNResponseInfo.ErrorMessage = "This PVT has been moved to another state by another user while you were setting up this action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "002"
                    _payPCNResponseInfo.ErrorCode = "002"
                    _payPCNResponseInfo.ErrorMessage = "The outstanding balance for this PVT has changed while you were setting up this action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "100"
                    _payPCNResponseInfo.ErrorCode = "100"
                    _payPCNResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                ' Unmapped SQL errors keep SQL Server's error number but show a fixed message,
                ' unlike ReturnToNTO, which passes on the raw text.
                Case Else
                    _payPCNResponseInfo.ErrorCode = ex.Number
                    _payPCNResponseInfo.ErrorMessage = "An error has been generated during the payment transaction. Please Contact your administrator quoting this error."
            End Select
            Exit Sub
        Catch ex As RealexPayments.RealAuth.TransactionFailedException
            _payPCNResponseInfo.ErrorMessage = ex.Message
            Exit Sub
        Catch ex As Exception
            ' All other failures land here as "111" with the exception text appended. These
            ' include card type mapping errors, unparsable expiry dates, bad currency or version
            ' settings, and a non-numeric gateway response code.
            _payPCNResponseInfo.ErrorCode = "111"
            _payPCNResponseInfo.ErrorMessage = "An error has been generated performing this action.Please contact your administrator quoting this error." & ex.Message
            Exit Sub
        Finally
            mySqlParameters = Nothing
        End Try
    End Sub

#Region "Payment"

    ''' <summary>
    ''' Builds the gateway request, sends it, and returns the outcome through the ByRef arguments.
    ''' It returns True only when the gateway answers with response code 2000. GetRequestInfo runs
    ''' outside the Try, so its exceptions propagate to payPCN.
    ''' </summary>
    Private Function ProcessPayment(ByRef intResponseCode As Integer, ByRef strMessage As String, ByRef strAuthCode As String, ByRef strTransactionRef As String) As Boolean

        Dim requestInfo As PayservePaymentIntegration.RequestInfo = GetRequestInfo()

        ' blnSuccess only records that the request returned without throwing. Whether the payment
        ' was approved is decided further down.
        Dim blnSuccess As Boolean = False
        Dim response As PayservePaymentIntegration.ResponseInfo = Nothing
        Dim ret As Boolean

        Try

            Dim payServeThirdPartyCore As New torriZa.PayservePaymentIntegration.PayserveThirdPartyCore()

            response = payServeThirdPartyCore.Request(requestInfo)
            blnSuccess = True

        Catch ex As Exception
            ' A throwing request is logged with the client reference and the full exception, then
            ' reported as code 9000.
            System.Diagnostics.Trace.TraceError("Payment gateway request failed for client reference " & requestInfo.ClientReference & ": " & ex.ToString())
        End Try
        ' The response code is parsed with Integer.Parse outside any Try, so a non-numeric code
        ' throws up to payPCN.
        If Not blnSuccess Then

            ' Example: any exception from Request gives intResponseCode 9000 and strMessage
            ' "e9000", and ret keeps its default False.
            intResponseCode = 9000
            strMessage = "e" & intResponseCode

        Else

            'write condition to check whether successful payment or not

            If Integer.Parse(response.PayServeResponseObject.ResponseCode) = 2000 Then 'succesful Transaction

                ' This branch runs only for a parsed code of 2000. The auth code and reference go
                ' back to payPCN for the payment entry.
                strAuthCode = response.AuthCode
                strTransactionRef = response.TransactionReference
                strMessage = String.Empty
                ret = True
            Else

                'Handle unsuccessful transactions
                intResponseCode = response.PayServeResponseObject.ResponseCode
                ' Example: a response code of 5 gives intResponseCode 5 and strMessage "e5", and
                ' payPCN copies both into the response.
                strMessage = "e" & intResponseCode
                ret = False
            End If

        End If

        Return ret

    End Function

    ''' <summary>
    ''' Copies payee, amount, card and date fields from _payPCNRequestInfo into a gateway request.
    ''' Currency, scheme and version come from lookups and app settings. Any parse or mapping
    ''' failure throws, and nothing here catches it.
    ''' </summary>
    Private Function GetRequestInfo() As PayservePaymentIntegration.RequestInfo

        Dim expirydate As Date
        Dim startdate As Date

        Dim requestInfo As New PayservePaymentIntegration.RequestInfo
        requestInfo.CustomerName = _payPCNRequestInfo.nvPayeeName
        requestInfo.LocationName = _payPCNRequestInfo.nvPayeeAddress
        requestInfo.ApacsMessageType = PayservePaymentIntegration.PayServeEnums.ApacsMessageType._B2
        requestInfo.Amount = _payPCNRequestInfo.monPaymentTotal ' to change the amount sent from this application to the premier Payment
        ' The transaction date is the server's local time when the request is built, not
        ' dtEventDateTime or dtPaymentDate.
        requestInfo.TransactionDate = System.DateTime.Now
        Dim intCurrencyCode As Integer

        ' Each case compares with the enum name after its underscore is removed, so "_GBP" becomes
        ' "GBP". The request code is trimmed first, so " GBP " matches too.
        Select Case _payPCNRequestInfo.nvCurrencyCode.Trim

            Case PayservePaymentIntegration.PayServeEnums.CurrencyCode._GBP.ToString.Replace("_", String.Empty).ToString

                requestInfo.CurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._GBP

            Case PayservePaymentIntegration.PayServeEnums.CurrencyCode._EUR.ToString.Replace("_", String.Empty).ToString

                requestInfo.CurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._EUR

            Case PayservePaymentIntegration.PayServeEnums.CurrencyCode._USD.ToString.Replace("_", String.Empty).ToString

                requestInfo.CurrencyCode = PayservePaymentIntegration.PayServeEnums.CurrencyCode._USD

            Case Else

                ' Any other code falls back to the DefaultCurrencyCode setting, converted to
                ' Integer. A missing or non-numeric setting throws.
                intCurrencyCode = ConfigurationManager.AppSettings("DefaultCurrencyCode").ToString
                requestInfo.CurrencyCode = intCurrencyCode

        End Select

        ' map the card type symbol to a scheme type
        Select Case _payPCNRequestInfo.nvCardType.ToLower

            Case "visa"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Visa

            Case "amex"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.American_Express

            Case "diners club / carte blanche"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Diners_Club

            ' These three symbols are accepted but leave SchemeType at whatever default
            ' RequestInfo has.
            Case "discover", "enroute", "jcb"

            Case "mastercard"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Mastercard

            Case "switch / maestro"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Maestro_International

            Case "solo"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Solo

            Case "corporate visa credit"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Corporate_Visa_Credit

            Case "visa delta"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Visa_Delta

            Case "maestro domestic"
                requestInfo.SchemeType = PayservePaymentIntegration.PayServeEnums.SchemeType.Maestro_Domestic

            Case Else
                ' Any unlisted symbol, including one with different spacing or wording, stops the
                ' payment with this exception, which payPCN reports as "111".
                Throw New Exception("Payment processor failed to map card type symbol " + _payPCNRequestInfo.nvCardType + " with available PayServe Scheme Types.")

        End Select

        requestInfo.PAN = _payPCNRequestInfo.nvCardNumber

        ' The expiry is the first day of the given month. Year and month must both parse and the
        ' month must be 1 to 12, or the Date constructor throws. Example: month "04" parses to 4.
        expirydate = New Date(Integer.Parse(_payPCNRequestInfo.nvCardExpiryYear), Integer.Parse(_payPCNRequestInfo.nvCardExpiryMonth), 1)
        requestInfo.ExpiryDate = expirydate

        ' A start date is sent only when a start month is given. The start year must then parse as
        ' well.
        If Not String.Equals(_payPCNRequestInfo.nvStartDateMonth, String.Empty) Then

            startdate = New Date(Integer.Parse(_payPCNRequestInfo.nvStartDateYear), Integer.Parse(_payPCNRequestInfo.nvStartDateMonth), 1)
            requestInfo.StartDate = startdate

        End If

        ' A zero issue number is sent as 0, and any other value is passed through unchanged.
        If Not _payPCNRequestInfo.intIssueNumber = 0 Then

            requestInfo.IssueNumber = _payPCNRequestInfo.intIssueNumber

        Else

            requestInfo.IssueNumber = 0
        End If


        ' The same client reference appears in the trace message when the gateway request throws.
        requestInfo.ClientReference = _payPCNRequestInfo.nvUserRef
        ' The Version setting must be present and numeric. Only 0 and 1 set Versions, and any
        ' other number leaves it at the RequestInfo default.
        Dim versions As Integer = Integer.Parse(ConfigurationManager.AppSettings("Version").ToString)

        If versions = 0 Then

            requestInfo.Versions = PayservePaymentIntegration.PayServeEnums.Versions._00

        ElseIf versions = 1 Then

            requestInfo.Versions = PayservePaymentIntegration.PayServeEnums.Versions._01

        End If

        Return requestInfo


    End Function

#End Region

End Class
End Namespace
