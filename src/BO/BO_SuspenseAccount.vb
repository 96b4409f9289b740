Imports torriZa.DAL
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports torriZa.PayservePaymentIntegration
Imports RealexPayments.RealAuth

Namespace BO
    Public Class BO_SuspenseAccount
        Implements IDisposable

        ''' <summary>
        ''' Holds the caller's input for AddPaymentToSuspense and stays Nothing until the property
        ''' is set, so that request must be assigned before AddPaymentToSuspense or
        ''' getPaymentInformationByProcessorName runs, because both read it directly.
        ''' </summary>
        Private _AddPaymentToSuspenseRequestInfo As AddPaymentToSuspenseRequestInfo
        ''' <summary>
        ''' Created with the instance and reused across calls. Each run overwrites ErrorCode and
        ''' ErrorMessage, but intSuspenseID is only written on the success paths, so after a failure
        ''' it still holds any value from an earlier call on the same instance.
        ''' </summary>
        Private _AddPaymentToSuspenseResponseInfo As New AddPaymentToSuspenseResponseInfo
        ''' <summary>
        ''' Must be set before RemoveSuspenseAcPayment is called, since that method reads its fields
        ''' without checking for Nothing.
        ''' </summary>
        Private _RemoveSuspenseAcPaymentRequestInfo As RemoveSuspenseAcPaymentRequestInfo
        ''' <summary>
        ''' Created with the instance and filled by RemoveSuspenseAcPayment on every path: success,
        ''' SQL error or other exception.
        ''' </summary>
        Private _RemoveSuspenseAcPaymentResponseInfo As New RemoveSuspenseAcPaymentResponseInfo

#Region " Class Member Declarations "
        ''' <summary>
        ''' Gateway settings loaded by getPaymentInformationByProcessorName from the first row it
        ''' reads. Of these, sampleQuickAuth uses the merchant ID, the three passwords, the payment
        ''' server URL, the currency code and the smallest unit. They stay at their defaults until
        ''' that load has succeeded.
        ''' </summary>
        Private _intProcessorID, _intVerificationTimeout, _intSmallestUnit, _intOrganisationID As Integer, _nvPaymentServerUrl, _nvPayUrl As String, _nvMerchantID, _nvAccountLogon, _nvSharedSecret, _nvLocationName, _nvCustomerName As String, _nvCurrencyCode As String, _nvrebatePassword As String, _nvnormalPassword As String, _nvrefundPassword As String
        Private disposedValue As Boolean = False        ' To detect redundant calls
#End Region

        ''' <summary>
        ''' Callers read ErrorCode, ErrorMessage and intSuspenseID here after calling
        ''' AddPaymentToSuspense. ErrorCode "000" marks success.
        ''' </summary>
        Public Property AddPaymentToSuspenseResponseInfo() As AddPaymentToSuspenseResponseInfo
            Get
                Return _AddPaymentToSuspenseResponseInfo
            End Get
            Set(ByVal value As AddPaymentToSuspenseResponseInfo)
                _AddPaymentToSuspenseResponseInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this property replaces the field that AddPaymentToSuspense, GetRequestInfo and
        ''' getPaymentInformationByProcessorName read, and the getter returns that same object.
        ''' </summary>
        Public Property AddPaymentToSuspenseRequestInfo() As AddPaymentToSuspenseRequestInfo
            Get
                Return _AddPaymentToSuspenseRequestInfo
            End Get
            Set(ByVal value As AddPaymentToSuspenseRequestInfo)
                _AddPaymentToSuspenseRequestInfo = value
            End Set
        End Property

        Public Property RemoveSuspenseAcPaymentResponseInfo() As RemoveSuspenseAcPaymentResponseInfo
            Get
                Return _RemoveSuspenseAcPaymentResponseInfo
            End Get
            Set(ByVal value As RemoveSuspenseAcPaymentResponseInfo)
                _RemoveSuspenseAcPaymentResponseInfo = value
            End Set
        End Property

        Public Property RemoveSuspenseAcPaymentRequestInfo() As RemoveSuspenseAcPaymentRequestInfo
            Get
                Return _RemoveSuspenseAcPaymentRequestInfo
            End Get
            Set(ByVal value As RemoveSuspenseAcPaymentRequestInfo)
                _RemoveSuspenseAcPaymentRequestInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Records a payment in the suspense account with one stored procedure called in two steps.
        ''' The first call, with operation "paymentToSuspenseEventEntry", creates the event. The
        ''' second, with operation "paymentToSuspensePaymentEntry", passes that event's ID back and
        ''' stores the payment. For payment type 2 the card is charged through a gateway between the
        ''' two calls. No exception escapes: every outcome is reported through
        ''' AddPaymentToSuspenseResponseInfo.
        ''' </summary>
        Public Sub AddPaymentToSuspense()
            ' Declaring the bound as 28 gives 29 slots, indexes 0 to 28, and every slot is filled
            ' below before any call, so the array matches the procedure's parameter list.
            Dim sqlParams(28) As SqlParameter
            sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParams(0).Value = _AddPaymentToSuspenseRequestInfo.intAttendantID
            sqlParams(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
            sqlParams(1).Value = _AddPaymentToSuspenseRequestInfo.intOrganisationID
            sqlParams(2) = New SqlParameter("@dtDateOfPayment", SqlDbType.DateTime)
            sqlParams(2).Value = _AddPaymentToSuspenseRequestInfo.dtDateOfPayment
            sqlParams(3) = New SqlParameter("@monPaymentAmount", SqlDbType.Money)
            sqlParams(3).Value = _AddPaymentToSuspenseRequestInfo.monPaymentAmount
            sqlParams(4) = New SqlParameter("@intPaymentTypeID", SqlDbType.Int)
            sqlParams(4).Value = _AddPaymentToSuspenseRequestInfo.intPaymentTypeID
            sqlParams(5) = New SqlParameter("@nvReceiptNumber", SqlDbType.NVarChar, 100)
            ' Only an exact empty string is turned into DBNull. A Nothing value fails
            ' String.Equals against String.Empty and is passed through unchanged. IIf evaluates
            ' both branches, which is harmless here because neither branch has side effects. The
            ' same pattern repeats for the other optional text fields below.
            sqlParams(5).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nvReceiptNumber, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nvReceiptNumber)
            sqlParams(6) = New SqlParameter("@strNotes", SqlDbType.NText, 100)
            sqlParams(6).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.strNotes, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.strNotes)
            sqlParams(7) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            sqlParams(7).Value = _AddPaymentToSuspenseRequestInfo.dtEventDateTime
            sqlParams(8) = New SqlParameter("@intStageId", SqlDbType.Int)
            sqlParams(8).Value = _AddPaymentToSuspenseRequestInfo.intStageID
            sqlParams(9) = New SqlParameter("@strReg", SqlDbType.NVarChar, 20)
            sqlParams(9).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.strReg, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.strReg)
            sqlParams(10) = New SqlParameter("@strPCNNumber", SqlDbType.NVarChar, 20)
            sqlParams(10).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.strPCNNumber, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.strPCNNumber)
            sqlParams(11) = New SqlParameter("@nv_ChequeNo", SqlDbType.NVarChar, 50)
            sqlParams(11).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_ChequeNo, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_ChequeNo)
            sqlParams(12) = New SqlParameter("@nv_CardNumber", SqlDbType.NVarChar, 50)
            sqlParams(12).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_CardNumber, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_CardNumber)
            sqlParams(13) = New SqlParameter("@nv_CardholderName", SqlDbType.NVarChar, 50)
            sqlParams(13).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_CardholderName, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_CardholderName)
            sqlParams(14) = New SqlParameter("@nv_CardExpiryMonth", SqlDbType.NVarChar, 20)
            sqlParams(14).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_CardExpiryMonth, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_CardExpiryMonth)
            sqlParams(15) = New SqlParameter("@nv_CardExpiryYear", SqlDbType.NVarChar, 20)
            sqlParams(15).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_CardExpiryYear, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_CardExpiryYear)
            sqlParams(16) = New SqlParameter("@nv_CardholderAddress", SqlDbType.NVarChar, 100)
            sqlParams(16).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_CardholderAddress, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_CardholderAddress)
            sqlParams(17) = New SqlParameter("@nv_PhoneNumber", SqlDbType.NVarChar, 50)
            sqlParams(17).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_PhoneNumber, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_PhoneNumber)
            sqlParams(18) = New SqlParameter("@nv_ContactName", SqlDbType.NVarChar, 50)
            sqlParams(18).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_ContactName, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_ContactName)
            sqlParams(19) = New SqlParameter("@nv_VoucherNumber", SqlDbType.NVarChar, 50)
            sqlParams(19).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_VoucherNumber, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_VoucherNumber)
            sqlParams(20) = New SqlParameter("@nv_VoucherPin", SqlDbType.NVarChar, 50)
            sqlParams(20).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_VoucherPin, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_VoucherPin)
            ' The operation value is set only inside the Try block. It selects which branch of
            ' GTKT_SP_AddPaymentToSuspenseAc runs, and it is changed between the first and second
            ' calls that reuse this same array.
            sqlParams(21) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 100)
            sqlParams(22) = New SqlParameter("@intEventID", SqlDbType.Int)
            ' Zero on the first call. Before the second call it is overwritten with the event ID
            ' returned by the first call, which links the payment entry to its event.
            sqlParams(22).Value = 0
            sqlParams(23) = New SqlParameter("@nv_AuthCode", SqlDbType.NVarChar, 50)
            sqlParams(24) = New SqlParameter("@nv_TRef", SqlDbType.NVarChar, 50)
            ' Type 5 takes a caller-supplied auth code, and every other type starts with DBNull.
            ' On the type 2 gateway paths both slots are overwritten later with the auth code and
            ' transaction reference returned by the gateway.
            If _AddPaymentToSuspenseRequestInfo.intPaymentTypeID = 5 Then
                sqlParams(23).Value = _AddPaymentToSuspenseRequestInfo.nvAuthCode
                sqlParams(24).Value = Convert.DBNull
            Else
                sqlParams(23).Value = Convert.DBNull
                sqlParams(24).Value = Convert.DBNull
            End If
            sqlParams(25) = New SqlParameter("@nv_CardSecurityNumber", SqlDbType.NVarChar, 50)
            sqlParams(25).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nv_CardSecurityNumber, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nv_CardSecurityNumber)
            sqlParams(26) = New SqlParameter("@nv_Status", SqlDbType.NVarChar, 50)
            sqlParams(26).Value = IIf(String.Equals(_AddPaymentToSuspenseRequestInfo.nvStatus, String.Empty), Convert.DBNull, _AddPaymentToSuspenseRequestInfo.nvStatus)
            sqlParams(27) = New SqlParameter("@int_SourceTypeID", SqlDbType.Int)
            sqlParams(27).Value = _AddPaymentToSuspenseRequestInfo.intSourceTypeID
            sqlParams(28) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
            sqlParams(28).Value = _AddPaymentToSuspenseRequestInfo.nvLocaleID

            Try
                Dim strMessage As String = String.Empty, intResponseCode As Integer = 0, strAuthCode As String = String.Empty, strTransactionRef As String = String.Empty, response As TransactionResponse
                Dim strResponse As String = String.Empty, result As Long = 0, eventID As Integer
                sqlParams(21).Value = "paymentToSuspenseEventEntry"
                ' First procedure call, which creates the event. Its scalar result goes through
                ' CInt into result, so a non-numeric return throws and is reported through the
                ' generic catch as "111".
                result = CInt(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddPaymentToSuspenseAc]", sqlParams))
                ' Only payment type 2 goes to a card gateway. Any other type makes exactly two
                ' procedure calls and then reports success.
                If _AddPaymentToSuspenseRequestInfo.intPaymentTypeID <> 2 Then
                    sqlParams(21).Value = "paymentToSuspensePaymentEntry"
                    sqlParams(22).Value = result
                    strResponse = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddPaymentToSuspenseAc]", sqlParams)
                    ' The second call returns "id~message". For example, "57~Saved" gives eventID
                    ' 57 and ErrorMessage "Saved". A reply without "~" makes index 1 throw, which
                    ' the generic catch reports as "111".
                    eventID = Int32.Parse(strResponse.Split("~")(0))
                    strResponse = strResponse.Split("~")(1).ToString()
                    ' pass the Event Group ID in the out parameter and extract one by one
                    _AddPaymentToSuspenseResponseInfo.ErrorCode = "000"
                    _AddPaymentToSuspenseResponseInfo.ErrorMessage = strResponse
                    _AddPaymentToSuspenseResponseInfo.intSuspenseID = eventID
                Else
                    Using payment As New BO_Payment
                        ' Looks up the card type symbol from intCardTypeID and stores it on the
                        ' request before either gateway path runs. GetRequestInfo's scheme mapping
                        ' and the CreditCard built in sampleQuickAuth both read this value.
                        _AddPaymentToSuspenseRequestInfo.nvCardType = payment.getCartTypeSymbolByID(_AddPaymentToSuspenseRequestInfo.intCardTypeID)
                    End Using

                    ' The ProcessorName app setting chooses the gateway. Only the exact value
                    ' "PayServe" uses ProcessPayment, and any other value uses the RealAuth path
                    ' after the database settings are loaded.
                    If ConfigurationManager.AppSettings("ProcessorName") = "PayServe" Then
                        ' ProcessPayment returns its results through ByRef arguments: the auth
                        ' code and transaction reference on success, or the response code and
                        ' message on failure.
                        If ProcessPayment(intResponseCode, strMessage, strAuthCode, strTransactionRef) Then
                            sqlParams(21).Value = "paymentToSuspensePaymentEntry"
                            sqlParams(22).Value = result
                            sqlParams(23).Value = strAuthCode
                            sqlParams(24).Value = strTransactionRef
                            strResponse = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddPaymentToSuspenseAc]", sqlParams)
                            eventID = Int32.Parse(strResponse.Split("~")(0))
                            strResponse = strResponse.Split("~")(1).ToString()
                            ' pass the Event Group ID in the out parameter and extract one by one
                            _AddPaymentToSuspenseResponseInfo.ErrorCode = "000"
                            _AddPaymentToSuspenseResponseInfo.ErrorMessage = strResponse
                            _AddPaymentToSuspenseResponseInfo.intSuspenseID = eventID
                        Else
                            ' On a PayServe decline or transport failure no payment entry is
                            ' written, and the code comes from ProcessPayment, for example "9000"
                            ' when the request itself threw.
                            _AddPaymentToSuspenseResponseInfo.ErrorCode = intResponseCode.ToString()
                            _AddPaymentToSuspenseResponseInfo.ErrorMessage = strMessage
                        End If
                    Else
                        ' getPaymentInformationByProcessorName returns the Integer -1 or 0, and
                        ' Not works bitwise here: Not -1 is 0 (False), so loading continues, while
                        ' Not 0 is -1 (True), so this error branch runs. Source type 0 is always
                        ' passed from here.
                        If Not getPaymentInformationByProcessorName(0) Then ' Payment Gateway Information not Found
                            _AddPaymentToSuspenseResponseInfo.ErrorCode = "110"
                            _AddPaymentToSuspenseResponseInfo.ErrorMessage = "Please fill up all necessary Payment details."
                            Exit Sub
                        End If

                        ' The property returns the same request object as the field, so
                        ' sampleQuickAuth reads the card fields this method has already filled,
                        ' including nvCardType.
                        response = sampleQuickAuth(AddPaymentToSuspenseRequestInfo)
                        ' A ResultCode of 0 is treated as an authorised charge. Any other code is
                        ' copied into the response without a payment entry being written.
                        If (response.ResultCode = 0) Then
                            sqlParams(21).Value = "paymentToSuspensePaymentEntry"
                            sqlParams(22).Value = result
                            sqlParams(23).Value = response.ResultAuthCode
                            sqlParams(24).Value = response.ResultPASRef
                            strResponse = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddPaymentToSuspenseAc]", sqlParams)
                            eventID = Int32.Parse(strResponse.Split("~")(0))
                            strResponse = strResponse.Split("~")(1).ToString()
                            ' pass the Event Group ID in the out parameter and extract one by one
                            _AddPaymentToSuspenseResponseInfo.ErrorCode = "000"
                            _AddPaymentToSuspenseResponseInfo.ErrorMessage = strResponse
                            _AddPaymentToSuspenseResponseInfo.intSuspenseID = eventID
                        Else
                            ' Payment Failed for some Reason
                            _AddPaymentToSuspenseResponseInfo.ErrorCode = response.ResultCode
                            ' The library's result message is returned to the caller as it is.
                            _AddPaymentToSuspenseResponseInfo.ErrorMessage = response.ResultMessage
                        End If
                    End If
                End If
            Catch SqlException As SqlClient.SqlException
                ' The SQL error number goes into ErrorCode, so database failures are told apart
                ' from gateway codes and from the generic "111" only by their value.
                _AddPaymentToSuspenseResponseInfo.ErrorCode = SqlException.Number
                _AddPaymentToSuspenseResponseInfo.ErrorMessage = SqlException.Message
            Catch ex As Exception
                _AddPaymentToSuspenseResponseInfo.ErrorCode = "111"
                _AddPaymentToSuspenseResponseInfo.ErrorMessage = ex.Message
            Finally
                ' Clearing the local array reference does not close anything, because SqlHelper
                ' owns the connection for each call.
                sqlParams = Nothing
            End Try
        End Sub


        ''' <summary>
        ''' Removes a suspense payment with one procedure call and reports the outcome only through
        ''' RemoveSuspenseAcPaymentResponseInfo, never by throwing.
        ''' </summary>
        Public Sub RemoveSuspenseAcPayment()
            Dim sqlParams(3) As SqlParameter
            sqlParams(0) = New SqlParameter("@intSuspenseId", SqlDbType.Int)
            sqlParams(0).Value = _RemoveSuspenseAcPaymentRequestInfo.intSuspenseId
            sqlParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParams(1).Value = _RemoveSuspenseAcPaymentRequestInfo.intAttendantID
            sqlParams(2) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            sqlParams(2).Value = _RemoveSuspenseAcPaymentRequestInfo.nvLocaleID

            Try
                Dim strSqlResponse As String = String.Empty, strResponse As String = String.Empty

                ' The procedure's scalar result becomes the success message, with ErrorCode "000".
                strSqlResponse = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RemoveSuspenseAcPayment]", sqlParams)
                _RemoveSuspenseAcPaymentResponseInfo.ErrorCode = "000"
                _RemoveSuspenseAcPaymentResponseInfo.ErrorMessage = strSqlResponse
            Catch SqlException As SqlClient.SqlException
                ' The procedure signals an already-removed payment by raising an error whose
                ' message text is exactly "001". That case is mapped to the resource key
                ' "WSPaymentAlreadyRemoved", and every other SQL error passes on its number and
                ' message.
                Select Case SqlException.Message
                    Case "001"
                        _RemoveSuspenseAcPaymentResponseInfo.ErrorCode = "001"
                        _RemoveSuspenseAcPaymentResponseInfo.ErrorMessage = "WSPaymentAlreadyRemoved"
                    Case Else
                        _RemoveSuspenseAcPaymentResponseInfo.ErrorCode = SqlException.Number
                        _RemoveSuspenseAcPaymentResponseInfo.ErrorMessage = SqlException.Message
                End Select
            Catch ex As Exception
                ' Non-SQL failures, such as a Nothing request object, are reported with the
                ' generic code "111", as in AddPaymentToSuspense.
                _RemoveSuspenseAcPaymentResponseInfo.ErrorCode = "111"
                _RemoveSuspenseAcPaymentResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParams = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Sends the request built by GetRequestInfo through the PayServe core and turns the
        ''' outcome into a Boolean plus ByRef outputs. Only response code 2000 counts as success.
        ''' GetRequestInfo runs before the Try block, so an exception while building the request
        ''' propagates to AddPaymentToSuspense.
        ''' </summary>
        Private Function ProcessPayment(ByRef intResponseCode As Integer, ByRef strMessage As String, ByRef strAuthCode As String, ByRef strTransactionRef As String) As Boolean
            Dim requestObj As RequestInfo = GetRequestInfo()
            Dim responseObj As ResponseInfo = Nothing
            Dim successPayment As Boolean = False
            Dim myCore As PayservePaymentIntegration.PayserveThirdPartyCore
            Try
                myCore = New PayservePaymentIntegration.PayserveThirdPartyCore
                responseObj = myCore.Request(requestObj)
                ' The flag is set only when Request returns without throwing, so a False value
                ' here means the call itself failed, not that the payment was declined.
                successPayment = True
            Catch exc As Exception
                ' Logs the full exception together with the client reference, which is the receipt
                ' number, before the failure is turned into code 9000.
                System.Diagnostics.Trace.TraceError("Payment gateway request failed for client reference " & requestObj.ClientReference & ": " & exc.ToString())
            End Try

            If (Not successPayment) Then
                ' 9000 is the local code for a request that threw, and the message becomes
                ' "e9000".
                intResponseCode = 9000
                strMessage = "e" & intResponseCode
                Return False
            Else
                ' The gateway response code arrives as text and is parsed here, so a non-numeric
                ' code throws out of this method and is reported by the caller as "111".
                If Int32.Parse(responseObj.PayServeResponseObject.ResponseCode) = 2000 Then
                    strAuthCode = responseObj.AuthCode
                    strTransactionRef = responseObj.TransactionReference
                    strMessage = String.Empty
                    Return True
                Else
                    ' The text code is converted implicitly to Integer for the ByRef output, and a
                    ' message such as "e" plus that code is built for the caller.
                    intResponseCode = responseObj.PayServeResponseObject.ResponseCode
                    strMessage = "e" & intResponseCode
                    Return False
                End If
            End If

        End Function

        ''' <summary>
        ''' Maps the suspense request onto a PayServe RequestInfo. It relies on nvCardType having
        ''' been set by AddPaymentToSuspense, and it reads the "DefaultCurrencyCode" and "Version"
        ''' app settings.
        ''' </summary>
        Private Function GetRequestInfo() As RequestInfo
            Dim reqInfo As RequestInfo = New RequestInfo
            Dim expiryDate As DateTime

            reqInfo.CustomerName = _AddPaymentToSuspenseRequestInfo.nv_CardholderName
            reqInfo.LocationName = _AddPaymentToSuspenseRequestInfo.nv_CardholderAddress
            reqInfo.ApacsMessageType = PayServeEnums.ApacsMessageType._B2
            reqInfo.Amount = _AddPaymentToSuspenseRequestInfo.monPaymentAmount
            reqInfo.TransactionDate = DateTime.Now
            ' Each enum name, for example "_GBP", has its underscore removed to give "GBP", and
            ' the trimmed request code is compared with that, so " EUR " matches EUR. A Nothing
            ' currency code throws at Trim.
            Select Case _AddPaymentToSuspenseRequestInfo.nvCurrencyCode.Trim
                Case PayServeEnums.CurrencyCode._GBP.ToString().Replace("_", String.Empty).ToString()
                    reqInfo.CurrencyCode = PayServeEnums.CurrencyCode._GBP
                Case PayServeEnums.CurrencyCode._EUR.ToString().Replace("_", String.Empty).ToString()
                    reqInfo.CurrencyCode = PayServeEnums.CurrencyCode._EUR
                Case PayServeEnums.CurrencyCode._USD.ToString().Replace("_", String.Empty).ToString()
                    reqInfo.CurrencyCode = PayServeEnums.CurrencyCode._USD
                Case Else
                    ' Any other currency falls back to the DefaultCurrencyCode app setting. If
                    ' that setting is absent, ToString on Nothing throws.
                    reqInfo.CurrencyCode = ConfigurationManager.AppSettings("DefaultCurrencyCode").ToString
            End Select

            ' The card type symbol is matched against fixed strings. Discover, enRoute and JCB,
            ' and any symbol not listed, leave SchemeType at its default value.
            Select Case _AddPaymentToSuspenseRequestInfo.nvCardType
                Case "Visa"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.Visa
                Case "AMEX"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.American_Express
                Case "Diners Club / Carte Blanche"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.Diners_Club
                Case "Discover", "enRoute", "JCB"

                Case "Mastercard"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.Mastercard
                Case "Switch / Maestro"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.Maestro_International
                Case "Solo"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.Solo
                Case "corporate visa credit"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.Corporate_Visa_Credit
                Case "visa delta"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.Visa_Delta
                Case "maestro domestic"
                    reqInfo.SchemeType = PayServeEnums.SchemeType.Maestro_Domestic
            End Select

            reqInfo.PAN = _AddPaymentToSuspenseRequestInfo.nv_CardNumber

            ' Month and year are parsed from text into the first day of that month. For example,
            ' month "3" gives day 1 of March in the given year. Non-numeric text or a month
            ' outside 1 to 12 throws.
            expiryDate = New DateTime(Int32.Parse(_AddPaymentToSuspenseRequestInfo.nv_CardExpiryYear), Int32.Parse(_AddPaymentToSuspenseRequestInfo.nv_CardExpiryMonth), 1)
            reqInfo.ExpiryDate = expiryDate


            ' A start date is sent only when a start month is present, and it reuses the
            ' expiryDate variable. A month given without a year makes Int32.Parse throw.
            If Not String.Equals(_AddPaymentToSuspenseRequestInfo.nvStartDateMonth, String.Empty) Then
                expiryDate = New DateTime(Int32.Parse(_AddPaymentToSuspenseRequestInfo.nvStartDateYear), Int32.Parse(_AddPaymentToSuspenseRequestInfo.nvStartDateMonth), 1)
                reqInfo.StartDate = expiryDate
            End If

            ' Not applies after the comparison, so this tests issue number <> 0. A non-zero number
            ' is copied, and zero, which is also an unset Integer, is sent as 0.
            If Not _AddPaymentToSuspenseRequestInfo.intIssueNumber = Nothing Then
                reqInfo.IssueNumber = _AddPaymentToSuspenseRequestInfo.intIssueNumber
            Else
                reqInfo.IssueNumber = 0
            End If

            reqInfo.ClientReference = _AddPaymentToSuspenseRequestInfo.nvReceiptNumber

            ' Reads the Version app setting as an integer. Only 0 and 1 map to a PayServe version,
            ' and other values leave Versions at its default.
            Dim intTempVersion As Integer = Int32.Parse(ConfigurationManager.AppSettings("Version").ToString())
            Select Case intTempVersion
                Case 0
                    reqInfo.Versions = PayServeEnums.Versions._00
                Case 1
                    reqInfo.Versions = PayServeEnums.Versions._01
            End Select
            Return reqInfo
        End Function

        ''' <summary>
        ''' Builds a CreditCard from the request and runs a RealAuth authorisation using the gateway
        ''' fields loaded by getPaymentInformationByProcessorName, which must have returned -1 first
        ''' or those credentials are empty. The expiry passed is MMYY: month "3" becomes "03",
        ''' followed by the year's characters from index 2 onward, so a four-digit year contributes
        ''' its last two digits.
        ''' </summary>
        Private Function sampleQuickAuth(ByVal reqInfo As AddPaymentToSuspenseRequestInfo) As TransactionResponse
            Dim cc As CreditCard = New CreditCard(reqInfo.nvCardType, reqInfo.nv_CardNumber, IIf(reqInfo.nv_CardExpiryMonth.Length = 2, reqInfo.nv_CardExpiryMonth, "0" + reqInfo.nv_CardExpiryMonth) & reqInfo.nv_CardExpiryYear.ToString().Substring(2), reqInfo.nv_CardholderName, reqInfo.nv_CardSecurityNumber, 1)
            Dim orderID As String, pcnNumber As String = String.Empty
            ' Without a PCN number the literal "00suspense" takes its place in the order ID.
            If (reqInfo.strPCNNumber = String.Empty) Then
                pcnNumber = "00suspense"
            Else
                pcnNumber = reqInfo.strPCNNumber
            End If

            ' The order ID is a 14-digit local timestamp, the PCN part and "02", joined by
            ' hyphens. Two requests for the same PCN in the same second would produce the same ID.
            orderID = System.DateTime.Now.ToString("yyyyMMddHHmmss") + "-" + pcnNumber + "-" + "02"
            Dim tReq As TransactionRequest = New TransactionRequest(_nvMerchantID, _nvnormalPassword, _nvrebatePassword, _nvrefundPassword, _nvPaymentServerUrl)
            ' The amount is converted to minor units. For example, 12.50 with a smallest unit of
            ' 100 gives 1250. CUInt rounds half to even, so 12.505 gives 1250, and a negative
            ' amount throws OverflowException.
            Dim tResp As TransactionResponse = tReq.Authorize("internet", orderID, _nvCurrencyCode, CUInt(reqInfo.monPaymentAmount * _intSmallestUnit), cc)
            Return tResp
        End Function

        ''' <summary>
        ''' Loads the gateway settings for the organisation on the current suspense request and the
        ''' configured processor name into the class fields, reading only the first row. It returns
        ''' -1 when a row exists and 0 when none does, so the caller can test the result with Not.
        ''' </summary>
        Public Function getPaymentInformationByProcessorName(ByVal intSourceTypeID As Integer) As Integer
            Dim sqlParams(4) As SqlParameter
            ' Getting Payment Information from DB
            sqlParams(0) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
            sqlParams(0).Value = "getPaymentInformationByProcessorName"
            sqlParams(1) = New SqlParameter("@intObjectID", SqlDbType.Int)
            ' No object ID is sent, so the lookup depends on organisation, processor name and
            ' source type.
            sqlParams(1).Value = DBNull.Value
            sqlParams(2) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
            sqlParams(2).Value = _AddPaymentToSuspenseRequestInfo.intOrganisationID
            sqlParams(3) = New SqlParameter("@nvProcessorName", SqlDbType.NVarChar, 50)
            sqlParams(3).Value = ConfigurationManager.AppSettings("ProcessorName").ToString()
            sqlParams(4) = New SqlParameter("@intSourceType", SqlDbType.Int)
            sqlParams(4).Value = intSourceTypeID
            ' The Using block closes the reader even though both branches return from inside it.
            Using dr As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PaymentThirdPartyInterfaceDetails]", sqlParams)
                If dr.HasRows Then
                    dr.Read()
                    _intProcessorID = Int32.Parse(dr("int_ProcessorID").ToString)
                    _nvPaymentServerUrl = dr("nv_PaymentServerUrl").ToString
                    _nvPayUrl = dr("nv_PayUrl").ToString
                    _nvMerchantID = dr("nv_MerchantID").ToString
                    _nvAccountLogon = dr("nv_AccountLogon").ToString
                    _nvSharedSecret = dr("nv_SharedSecret").ToString
                    _nvLocationName = dr("nv_LocationName").ToString
                    _nvCustomerName = dr("nv_CustomerName").ToString
                    _nvCurrencyCode = dr("nv_CurrencyCode").ToString
                    ' Int32.Parse receives the column object implicitly converted to text, so a
                    ' DBNull in int_VerificationTimeout or int_SmallestUnit throws out of this
                    ' method.
                    _intVerificationTimeout = Int32.Parse(dr("int_VerificationTimeout"))
                    _intSmallestUnit = Int32.Parse(dr("int_SmallestUnit"))
                    _nvnormalPassword = dr("nv_normalPassword").ToString
                    _nvrebatePassword = dr("nv_rebatePassword").ToString
                    _nvrefundPassword = dr("nv_refundPassword").ToString

                    Return -1
                Else
                    Return 0
                End If
            End Using
        End Function

#Region " IDisposable Support "
        ''' <summary>
        ''' Only marks the instance as disposed. Nothing else is released here, and disposedValue is
        ''' not checked by the other methods.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            disposedValue = True
        End Sub

        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


    End Class
End Namespace
