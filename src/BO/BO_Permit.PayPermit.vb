Imports System.Web
Imports ProxySoapClientCS.EmailService
Imports System.Configuration
Imports RealexPayments.RealAuth
Imports torriZa.PayservePaymentIntegration

Imports System.Security.Cryptography

Imports RealexPayments.RealAuth.HPP

Namespace BO

Partial Public Class BO_Permit
    Implements IDisposable

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Sub payPermit()

        ' Records a permit payment against the GTKT_SP_PayPermit procedure in two calls. The first
        ' call, with operation "payPermitEventEntry", creates the event and returns its ID. The
        ' second, "payPermitPaymentEntry", records the payment against that event ID. Payment type
        ' 2 must first be approved by a card processor, which the ProcessorName setting selects:
        ' PayServe goes through ProcessPayment and GetRequestInfo, and any other processor has its
        ' details loaded into instance fields by getPaymentInformationByProcessorName before
        ' sampleQuickAuth runs. One parameter array serves every call, and slots 37 to 40 are
        ' rewritten between calls. Every outcome is written to _payPermitResponseInfo, with "000"
        ' for success.
        Dim param(45) As SqlClient.SqlParameter

        param(0) = New SqlClient.SqlParameter("@int_PermitID", SqlDbType.Int)
        param(0).Value = _payPermitRequestInfo.intPermitID

        param(1) = New SqlClient.SqlParameter("@int_AttendantID", SqlDbType.Int)
        param(1).Value = _payPermitRequestInfo.intAttendantID

        param(2) = New SqlClient.SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        param(2).Value = _payPermitRequestInfo.dtEventDateTime

        param(3) = New SqlClient.SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' Each text field is tested with Equals, so it must not be Nothing; an empty string is
        ' sent as NULL. These assignments run before the Try, so an exception here goes to the
        ' caller instead of becoming "111".
        param(3).Value = IIf(_payPermitRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.ntxtEventNotes)

        param(4) = New SqlClient.SqlParameter("@int_StageID", SqlDbType.Int)
        param(4).Value = _payPermitRequestInfo.intStageID

        param(5) = New SqlClient.SqlParameter("@int_PaymentTypeID", SqlDbType.Int)
        param(5).Value = _payPermitRequestInfo.intPaymentTypeID

        param(6) = New SqlClient.SqlParameter("@nv_CardNumber", SqlDbType.NVarChar, 20)
        param(6).Value = IIf(_payPermitRequestInfo.nvCardNumber.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvCardNumber)

        param(7) = New SqlClient.SqlParameter("@nv_CardExpiryMonth", SqlDbType.NVarChar, 2)
        param(7).Value = IIf(_payPermitRequestInfo.nvCardExpiryMonth.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvCardExpiryMonth)

        param(8) = New SqlClient.SqlParameter("@nv_CardExpiryYear", SqlDbType.NVarChar, 4)
        param(8).Value = IIf(_payPermitRequestInfo.nvCardExpiryYear.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvCardExpiryYear)

        param(9) = New SqlClient.SqlParameter("@nv_CardPin", SqlDbType.NVarChar, 10)
        param(9).Value = IIf(_payPermitRequestInfo.nvCardPin.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvCardPin)

        param(10) = New SqlClient.SqlParameter("@nv_CardSecurityNumber", SqlDbType.NVarChar, 10)
        param(10).Value = IIf(_payPermitRequestInfo.nvCardSecurityNumber.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvCardSecurityNumber)

        param(11) = New SqlClient.SqlParameter("@int_CardTypeID", SqlDbType.Int)
        ' A card type ID of 0 means that no card type was given, and it is sent as NULL.
        param(11).Value = IIf(_payPermitRequestInfo.intCardTypeID = 0, Convert.DBNull, _payPermitRequestInfo.intCardTypeID)

        param(12) = New SqlClient.SqlParameter("@nv_ReceiptNumber", SqlDbType.NVarChar, 20)
        param(12).Value = IIf(_payPermitRequestInfo.nvReceiptNumber.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvReceiptNumber)

        param(13) = New SqlClient.SqlParameter("@nv_ChequeNumber", SqlDbType.NVarChar, 20)
        param(13).Value = IIf(_payPermitRequestInfo.nvChequeNumber.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvChequeNumber)

        param(14) = New SqlClient.SqlParameter("@nv_ContactName", SqlDbType.NVarChar, 70)
        param(14).Value = IIf(_payPermitRequestInfo.nvContactName.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvContactName)

        param(15) = New SqlClient.SqlParameter("@nv_PayeeName", SqlDbType.NVarChar, 70)
        param(15).Value = IIf(_payPermitRequestInfo.nvPayeeName.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvPayeeName)

        param(16) = New SqlClient.SqlParameter("@nv_PayeeAddress", SqlDbType.NVarChar, 120)
        param(16).Value = IIf(_payPermitRequestInfo.nvPayeeAddress.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvPayeeAddress)

        param(17) = New SqlClient.SqlParameter("@nv_VoucherSerialNo", SqlDbType.NVarChar, 50)
        param(17).Value = IIf(_payPermitRequestInfo.nvVoucherSerialNo.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvVoucherSerialNo)

        param(18) = New SqlClient.SqlParameter("@nv_VoucherPinNo", SqlDbType.NVarChar, 20)
        param(18).Value = IIf(_payPermitRequestInfo.nvVoucherPinNo.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvVoucherPinNo)

        param(19) = New SqlClient.SqlParameter("@bit_SMSforDriver", SqlDbType.Bit)
        param(19).Value = _payPermitRequestInfo.bitSMSforDriver

        param(20) = New SqlClient.SqlParameter("@nv_SMSNumber", SqlDbType.NVarChar, 50)
        param(20).Value = IIf(_payPermitRequestInfo.nvSMSNumber.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvSMSNumber)

        param(22) = New SqlClient.SqlParameter("@mon_PermitCost", SqlDbType.Money)
        param(22).Value = _payPermitRequestInfo.monPermitCost

        param(23) = New SqlClient.SqlParameter("@mon_PermitCost_Display", SqlDbType.NVarChar, 20)
        ' Every money amount is sent twice: once as a Money value and once as preformatted display
        ' text.
        param(23).Value = _payPermitRequestInfo.monPermitCostDisplay

        param(24) = New SqlClient.SqlParameter("@mon_AddressLevy", SqlDbType.Money)
        param(24).Value = _payPermitRequestInfo.monAddressLevy

        param(25) = New SqlClient.SqlParameter("@mon_AddressLevy_Display", SqlDbType.NVarChar, 20)
        param(25).Value = _payPermitRequestInfo.monAddressLevyDisplay

        param(26) = New SqlClient.SqlParameter("@mon_PermitTotal", SqlDbType.Money)
        param(26).Value = _payPermitRequestInfo.monPermitTotal

        param(27) = New SqlClient.SqlParameter("@mon_PermitTotal_Display", SqlDbType.NVarChar, 20)
        param(27).Value = _payPermitRequestInfo.monPermitTotalDisplay

        param(28) = New SqlClient.SqlParameter("@nv_CardExpiryMonth_Display", SqlDbType.NVarChar, 20)
        param(28).Value = _payPermitRequestInfo.nvCardExpiryMonthDisplay


        '28 Sept
        param(29) = New SqlClient.SqlParameter("@intEventTypeID", SqlDbType.Int)
        param(29).Value = _payPermitRequestInfo.intEventTypeID
        '28 Sept

        param(30) = New SqlClient.SqlParameter("@intEventDescID", SqlDbType.Int)
        param(30).Value = _payPermitRequestInfo.intEventDescID


        'New Parameters
        param(31) = New SqlClient.SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        param(31).Value = _payPermitRequestInfo.nvStatus

        param(32) = New SqlClient.SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
        param(32).Value = _payPermitRequestInfo.nvDesc

        param(33) = New SqlClient.SqlParameter("@bitPayment", SqlDbType.Bit)
        param(33).Value = _payPermitRequestInfo.bitPayment

        param(34) = New SqlClient.SqlParameter("@bitPermitCharge", SqlDbType.Bit)
        param(34).Value = _payPermitRequestInfo.bitPermitCharge

        param(35) = New SqlClient.SqlParameter("@intNextStage", SqlDbType.Int)
        param(35).Value = _payPermitRequestInfo.intNextStage

        param(36) = New SqlClient.SqlParameter("@bitSaveStage", SqlDbType.Bit)
        param(36).Value = _payPermitRequestInfo.bitSaveStage
        'End of New Parameters

        param(37) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 100)

        ' The event ID is 0 for the first call. It is replaced by the ID that call returns before
        ' the payment entry is written.
        param(38) = New SqlClient.SqlParameter("@intEventID", SqlDbType.Int)
        param(38).Value = 0

        ' The auth code and transaction reference slots get their values below, chosen by payment
        ' type. The card path overwrites both with the processor's results.
        param(39) = New SqlClient.SqlParameter("@nv_AuthCode", SqlDbType.NVarChar, 50)

        param(40) = New SqlClient.SqlParameter("@nv_TRef", SqlDbType.NVarChar, 50)

        'new Addition
        If _payPermitRequestInfo.intPaymentTypeID = 5 Then
            ' Payment type 5 carries its auth code in the request and sends no transaction
            ' reference.
            param(39).Value = _payPermitRequestInfo.nvAuthCode
            param(40).Value = DBNull.Value
        ElseIf _payPermitRequestInfo.intPaymentTypeID = 28 Then
            ' Payment type 28 sends the request's transaction reference, or NULL when that
            ' reference is empty.
            param(40).Value = IIf(_payPermitRequestInfo.nvTransactionRef.Equals(String.Empty), Convert.DBNull, _payPermitRequestInfo.nvTransactionRef)
        Else
            param(39).Value = DBNull.Value
            param(40).Value = DBNull.Value
        End If

        'New Addition
        param(41) = New SqlClient.SqlParameter("@bool_isAddressLevyUpdated", SqlDbType.Bit)
        param(41).Value = _payPermitRequestInfo.isAddressLevyUpdated


        'New Delete Section
        param(42) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        param(42).Value = _payPermitRequestInfo.intReasonID

        param(43) = New SqlClient.SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
        param(43).Value = _payPermitRequestInfo.nvLocaleID

        param(44) = New SqlClient.SqlParameter("@dtPaymentDate", SqlDbType.DateTime)
        param(44).Value = _payPermitRequestInfo.dtPaymentDate
        'End of New Delete Section

        param(45) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        param(45).Value = _payPermitRequestInfo.intOperationID

        Try

            '3 Oct 2013
            Dim NVstrPayserverMessage As String = String.Empty
            ' These four values are filled ByRef by ProcessPayment and are used only on the
            ' PayServe path.
            Dim IntstrPayserverResponseCode As Integer = 0
            Dim strPayServerAuthCode As String = String.Empty
            Dim strPayServerTransactionRef As String = String.Empty
            '3 Oct 2013

            Dim strMessage As String = String.Empty
            Dim intEventID As Long = 0

            ' The first call records the event. Its scalar result is converted with CInt and
            ' becomes the event ID that the later payment entry points to.
            param(37).Value = "payPermitEventEntry"
            intEventID = CInt(torriZa.DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPermit]", param))

            ' Only payment type 2 goes to a card processor. Every other type is written straight
            ' to the database as a payment entry.
            If _payPermitRequestInfo.intPaymentTypeID <> 2 Then
                param(37).Value = "payPermitPaymentEntry"
                param(38).Value = intEventID

                strMessage = torriZa.DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPermit]", param)

                _payPermitResponseInfo.ErrorCode = "000"
                _payPermitResponseInfo.ErrorMessage = strMessage
            Else
                'Card Type
                Using _myPayment As New BO_Payment
                    ' The card type ID is turned into a symbol here, and GetRequestInfo later
                    ' matches that symbol against scheme names. The Using block disposes the
                    ' lookup object straight away.
                    _payPermitRequestInfo.nvCardType = _myPayment.getCartTypeSymbolByID(_payPermitRequestInfo.intCardTypeID)
                End Using

                ' The setting is compared case-sensitively. A missing setting or any other value
                ' takes the else branch.
                If System.Configuration.ConfigurationManager.AppSettings("ProcessorName") = "PayServe" Then

                    ' Only an approved gateway response leads to the payment entry. That entry
                    ' stores the gateway's auth code and transaction reference in slots 39 and 40.
                    If Me.ProcessPayment(IntstrPayserverResponseCode, NVstrPayserverMessage, strPayServerAuthCode, strPayServerTransactionRef) = True Then

                        param(37).Value = "payPermitPaymentEntry"
                        param(38).Value = intEventID
                        param(39).Value = strPayServerAuthCode
                        param(40).Value = strPayServerTransactionRef

                        strMessage = torriZa.DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPermit]", param)

                        _payPermitResponseInfo.ErrorCode = "000"
                        _payPermitResponseInfo.ErrorMessage = strMessage
                    Else
                        ' On a decline, the code is the gateway's response code, or 9000 if the
                        ' request itself failed. The message is "e" followed by that code, for
                        ' example 9000 gives "e9000".
                        _payPermitResponseInfo.ErrorCode = IntstrPayserverResponseCode.ToString
                        _payPermitResponseInfo.ErrorMessage = NVstrPayserverMessage
                    End If
                    ' This exit still runs the Finally block, so the parameter array is released
                    ' on this path too.
                    Exit Sub
                Else


                    ' Source type 1 is passed to the configuration lookup. When that lookup finds
                    ' no row, the payment is refused with "110" before any processor is contacted.
                    If Not getPaymentInformationByProcessorName(1) Then
                        _payPermitResponseInfo.ErrorCode = "110"
                        _payPermitResponseInfo.ErrorMessage = "Please fill up all necessary Payment details."
                        Exit Sub
                    End If

                    ' The response is treated as approved only when ResultCode is 0. Its auth code
                    ' and PAS reference then fill slots 39 and 40.
                    Dim response As TransactionResponse = sampleQuickAuth(Me.payPermitRequestInfo)


                    If response.ResultCode = 0 Then

                        param(37).Value = "payPermitPaymentEntry"
                        param(38).Value = intEventID
                        param(39).Value = response.ResultAuthCode
                        param(40).Value = response.ResultPASRef

                        strMessage = torriZa.DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPermit]", param)

                        _payPermitResponseInfo.ErrorCode = "000"
                        _payPermitResponseInfo.ErrorMessage = strMessage
                    Else
                        ' The processor's numeric result code is stored as the error code text,
                        ' together with its own message.
                        _payPermitResponseInfo.ErrorCode = response.ResultCode
                        _payPermitResponseInfo.ErrorMessage = response.ResultMessage
                    End If

                End If

            End If


        Catch ex As Data.SqlClient.SqlException

            ' The procedure signals stage conflicts by raising errors whose message is exactly
            ' "001" or "100". Any other SQL error reports the server error number and its raw
            ' message.
            Dim message As String = ex.Message
            If message = "001" Then
                _payPermitResponseInfo.ErrorCode = "001"
                _payPermitResponseInfo.ErrorMessage = "This action is not now permitted on this Permit as another user has moved it into a state where this action is not permitted."
            ElseIf message = "100" Then
                _payPermitResponseInfo.ErrorCode = "100"
                _payPermitResponseInfo.ErrorMessage = "This operation is not permitted on this Permit, due to the fact that the stage in which this Permit is going to be moved is not in the list of next allowed stage list."
            Else
                _payPermitResponseInfo.ErrorCode = ex.Number
                _payPermitResponseInfo.ErrorMessage = ex.Message
            End If
            Exit Sub

        Catch validationException As DataValidationException
            ' These two exception types set only the message. ErrorCode keeps whatever value it
            ' held before.
            _payPermitResponseInfo.ErrorMessage = validationException.Message
            Exit Sub
        Catch textException As TransactionFailedException
            _payPermitResponseInfo.ErrorMessage = textException.Message
            Exit Sub
        Catch exp As System.Exception
            ' Any remaining failure is reported as "111". That includes a non-numeric event ID, a
            ' missing setting, or card dates that fail to parse.
            _payPermitResponseInfo.ErrorCode = "111"
            _payPermitResponseInfo.ErrorMessage = exp.Message
            Exit Sub
        Finally
            param = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Loads the settings of the processor named by ProcessorName for the permit in
    ''' _payPermitRequestInfo into private fields for later gateway calls. The organisation is
    ''' always sent as 0. The result is False only when the procedure returns no rows.
    ''' </summary>
    Public Function getPaymentInformationByProcessorName(ByVal intSourceTypeID As Integer) As Boolean

        Dim param(4) As SqlClient.SqlParameter

        param(0) = New SqlClient.SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        param(0).Value = "getPaymentInformationByProcessorName"

        param(1) = New SqlClient.SqlParameter("@intObjectID", SqlDbType.BigInt)
        param(1).Value = _payPermitRequestInfo.intPermitID

        param(2) = New SqlClient.SqlParameter("@intOrganisationID", SqlDbType.Int)
        param(2).Value = 0
        '********************************************************
        '******* Retrieving Analysis By OrganisationID **********

        param(3) = New SqlClient.SqlParameter("@nvProcessorName", SqlDbType.NVarChar, 50)
        ' A missing ProcessorName setting makes ToString throw here. When reached from payPermit,
        ' that missing value first fails the "PayServe" test, so the error ends in payPermit's
        ' general catch as "111".
        param(3).Value = System.Configuration.ConfigurationManager.AppSettings("ProcessorName").ToString

        param(4) = New SqlClient.SqlParameter("@intSourceType", SqlDbType.Int)
        param(4).Value = intSourceTypeID

        Using _paymentInfo As SqlClient.SqlDataReader = torriZa.DAL.SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PaymentThirdPartyInterfaceDetails]", param)
            If Not _paymentInfo.HasRows() Then
                Return False
            End If

            ' Only the first row is read, even if the procedure returns more than one.
            _paymentInfo.Read()
            ' ToString turns NULL into an empty string, so a NULL processor ID makes Integer.Parse
            ' throw a FormatException.
            _intProcessorID = Integer.Parse(_paymentInfo("int_ProcessorID").ToString)
            _nvPaymentServerUrl = _paymentInfo("nv_PaymentServerUrl").ToString
            _nvPayUrl = _paymentInfo("nv_PayUrl").ToString
            _nvMerchantID = _paymentInfo("nv_MerchantID").ToString
            _nvAccountLogon = _paymentInfo("nv_AccountLogon").ToString
            _nvSharedSecret = _paymentInfo("nv_SharedSecret").ToString
            _nvLocationName = _paymentInfo("nv_LocationName").ToString
            _nvCustomerName = _paymentInfo("nv_CustomerName").ToString
            _nvCurrencyCode = _paymentInfo("nv_CurrencyCode").ToString
            ' The raw column value is converted to text implicitly before parsing, so a NULL in
            ' these integer columns throws instead of reading as empty.
            _intVerificationTimeout = Integer.Parse(_paymentInfo("int_VerificationTimeout"))
            _intSmallestUnit = Integer.Parse(_paymentInfo("int_SmallestUnit"))
            _nvnormalPassword = _paymentInfo("nv_normalPassword").ToString
            _nvrebatePassword = _paymentInfo("nv_rebatePassword").ToString
            _nvrefundPassword = _paymentInfo("nv_refundPassword").ToString

            Return True

        End Using


    End Function

    '12 October 2013 
    Private Function ProcessPayment(ByRef intResponseCode As Integer, ByRef strMessage As String, ByRef strAuthCode As String, ByRef strTransactionRef As String) As Boolean

        ' Sends one authorisation request to the PayServe gateway. The outcome comes back as a
        ' Boolean plus the ByRef code, message, auth code and reference. On success only the auth
        ' code, reference and message are written, so the caller's response code stays as it was.
        Dim objThirdPartyPaymentGatewayCore As PayservePaymentIntegration.PayserveThirdPartyCore

        Dim objRequest As PayservePaymentIntegration.RequestInfo
        Dim objResponse As PayservePaymentIntegration.ResponseInfo

        Dim blCall As Boolean = False

        ' The request is built outside the Try. A card date that fails to parse therefore
        ' propagates to payPermit instead of becoming code 9000.
        objRequest = GetRequestInfo()
        objResponse = Nothing

        blCall = False

        Try

            objThirdPartyPaymentGatewayCore = New PayservePaymentIntegration.PayserveThirdPartyCore
            objResponse = objThirdPartyPaymentGatewayCore.Request(objRequest)
            ' blCall becomes True only when Request returns without throwing. Any exception is
            ' traced together with the client reference and turned into code 9000 below.
            blCall = True
        Catch ex As Exception
            System.Diagnostics.Trace.TraceError("Payment gateway request failed for client reference " & objRequest.ClientReference & ": " & ex.ToString())
        End Try

        If blCall = False Then
            intResponseCode = 9000
            strMessage = "e" & intResponseCode
            Return False
        End If

        ' Gateway response code 2000 is the only one treated as approval. Any other code is
        ' returned to the caller as the failure code.
        If CType(objResponse.PayServeResponseObject.ResponseCode, Integer) = 2000 Then
            strAuthCode = objResponse.AuthCode

            strTransactionRef = objResponse.TransactionReference
            strMessage = String.Empty

            Return True
        Else
            intResponseCode = CType(objResponse.PayServeResponseObject.ResponseCode, Integer)
            strMessage = "e" & intResponseCode
            Return False
        End If

    End Function

    ''' <summary>
    ''' Copies the payer, amount, card and reference fields from _payPermitRequestInfo into a new
    ''' gateway request. The transaction time is the local current time, and the message type is
    ''' fixed at _B2.
    ''' </summary>
    Private Function GetRequestInfo() As PayservePaymentIntegration.RequestInfo
        Dim objPaymentRequestInfo As New PayservePaymentIntegration.RequestInfo

        objPaymentRequestInfo.CustomerName = _payPermitRequestInfo.nvPayeeName
        objPaymentRequestInfo.LocationName = _payPermitRequestInfo.nvPayeeAddress
        objPaymentRequestInfo.ApacsMessageType = PayServeEnums.ApacsMessageType._B2

        objPaymentRequestInfo.Amount = _payPermitRequestInfo.monPermitTotal
        objPaymentRequestInfo.TransactionDate = Date.Now

        Dim etCurrCode As Integer
        ' Each case compares against the enum name with its underscores removed, so _GBP matches
        ' "GBP". The match is case-sensitive after trimming, so "gbp" falls to the default, which
        ' parses the DefaultCurrencyCode setting as an integer enum value.
        Select Case _payPermitRequestInfo.nvCurrencyCode.Trim
            Case PayServeEnums.CurrencyCode._GBP.ToString.Replace("_", String.Empty).ToString
                objPaymentRequestInfo.CurrencyCode = PayServeEnums.CurrencyCode._GBP
            Case PayServeEnums.CurrencyCode._EUR.ToString.Replace("_", String.Empty).ToString
                objPaymentRequestInfo.CurrencyCode = PayServeEnums.CurrencyCode._EUR
            Case PayServeEnums.CurrencyCode._USD.ToString.Replace("_", String.Empty).ToString
                objPaymentRequestInfo.CurrencyCode = PayServeEnums.CurrencyCode._USD
            Case Else
                etCurrCode = CInt(ConfigurationManager.AppSettings.Get("DefaultCurrencyCode").ToString())
                objPaymentRequestInfo.CurrencyCode = CType(etCurrCode, PayServeEnums.CurrencyCode)
        End Select

        ' The card type symbol is lower-cased before matching. VB cases do not fall through, so a
        ' name with an empty case, or a name not listed, leaves SchemeType as the new request set
        ' it.
        Select Case _payPermitRequestInfo.nvCardType.ToLower
            Case "visa"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.Visa
            Case "amex"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.American_Express
            Case "diners club / carte blanche"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.Diners_Club
            Case "discover"
            Case "enroute"
            Case "jcb"
            Case "mastercard"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.Mastercard
            Case "switch / maestro"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.Maestro_International
            Case "solo"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.Solo
            Case "corporate visa credit"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.Corporate_Visa_Credit
            Case "visa delta"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.Visa_Delta
            Case "maestro domestic"
                objPaymentRequestInfo.SchemeType = PayServeEnums.SchemeType.Maestro_Domestic
        End Select

        objPaymentRequestInfo.PAN = _payPermitRequestInfo.nvCardNumber

        ' The expiry date is the first day of the expiry month. The month must be 1 to 12, or the
        ' Date constructor throws. A two-digit year is used literally as that year number.
        Dim dateLastMonth As Date = New Date(Integer.Parse(_payPermitRequestInfo.nvCardExpiryYear), Integer.Parse(_payPermitRequestInfo.nvCardExpiryMonth), 1)
        objPaymentRequestInfo.ExpiryDate = dateLastMonth

        ' A start date is built only when a start month is given, and the start year must then
        ' parse as well.
        If Not String.Equals(_payPermitRequestInfo.nvStartDateMonth, String.Empty) Then
            Dim startDate As Date = New Date(Integer.Parse(_payPermitRequestInfo.nvStartDateYear), Integer.Parse(_payPermitRequestInfo.nvStartDateMonth), 1)
            objPaymentRequestInfo.StartDate = startDate
        End If

        If Not _payPermitRequestInfo.intIssueNumber = 0 Then
            objPaymentRequestInfo.IssueNumber = _payPermitRequestInfo.intIssueNumber
        Else
            objPaymentRequestInfo.IssueNumber = 0
        End If

        ' The client reference is also the value written to the trace when the gateway call
        ' throws.
        objPaymentRequestInfo.ClientReference = _payPermitRequestInfo.nvUserRef

        ' The Version setting must parse as an integer. Values other than 0 and 1 leave Versions
        ' as the new request set it.
        Dim version As Integer = CInt(ConfigurationManager.AppSettings.Get("Version").ToString())
        If version = 0 Then
            objPaymentRequestInfo.Versions = PayServeEnums.Versions._00
        ElseIf version = 1 Then
            objPaymentRequestInfo.Versions = PayServeEnums.Versions._01
        End If

        Return objPaymentRequestInfo

    End Function

End Class

End Namespace
