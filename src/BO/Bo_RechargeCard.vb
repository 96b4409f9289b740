' Wraps a set of recharge-card stored procedures behind one object that carries its input and
' output as state. A caller fills rcRequest (or rcResetNotWhiteListedCards for the reset
' operation), calls one operation method, then reads rcResponse. Each method copies request fields
' into SqlParameter objects, runs its procedure through SqlHelper with BO_Common.strConnStr, and
' records the outcome in rcResponse.ErrorCode and ErrorMessage. The code is "000" with the
' procedure's message on success, the SQL error number on a SqlException, or "111" on any other
' caught exception. Every method returns True whatever happens, so only ErrorCode tells success
' from failure.
Imports System.Data.SqlClient
Imports System.Data
Imports torriZa.DAL
Namespace BO
''' <summary>
''' Holds one request object per call shape and a single response object shared by all operations;
''' no reader or parameter array outlives the method call that created it.
''' </summary>
Public Class Bo_RechargeCard
    Implements IDisposable
    ''' <summary>
    ''' Input for every operation except ResetNotWhiteListed; the methods only read it and never
    ''' write back into it.
    ''' </summary>
    Private _rcRequest As RechargeCardRequestInfo
    ''' <summary>
    ''' Shared output: ErrorCode and ErrorMessage are rewritten whenever a procedure call completes
    ''' or throws inside its inner Try, while RechargeCardID and PaymentID change only when an add
    ''' procedure returns a row, so stale values from an earlier call can remain.
    ''' </summary>
    Private _rcResponse As RechargeCardResponseInfo
    ''' <summary>
    ''' Separate input used only by ResetNotWhiteListed, which sends a From/To date range and no
    ''' card ID.
    ''' </summary>
    Private _rcResetNotWhiteListedCards As ResetNotWhiteListedRequestInfo

    ''' <summary>
    ''' Creating all three objects here means the properties never return Nothing unless a caller
    ''' assigns Nothing through a setter.
    ''' </summary>
    Public Sub New()
        _rcRequest = New RechargeCardRequestInfo
        _rcResponse = New RechargeCardResponseInfo
        _rcResetNotWhiteListedCards = New ResetNotWhiteListedRequestInfo
    End Sub

    Public Property rcResetNotWhiteListedCards() As ResetNotWhiteListedRequestInfo
        Get
            Return _rcResetNotWhiteListedCards
        End Get
        Set(ByVal value As ResetNotWhiteListedRequestInfo)
            _rcResetNotWhiteListedCards = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the request lets a caller prepare it elsewhere; each operation reads whichever
    ''' object is assigned at the moment it runs.
    ''' </summary>
    Public Property rcRequest() As RechargeCardRequestInfo
        Get
            Return _rcRequest
        End Get
        Set(ByVal value As RechargeCardRequestInfo)
            _rcRequest = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a new response object redirects where later calls write; ActivateCard goes through
    ''' this property and the other methods through the field, which hold the same object.
    ''' </summary>
    Public Property rcResponse() As RechargeCardResponseInfo
        Get
            Return _rcResponse
        End Get
        Set(ByVal value As RechargeCardResponseInfo)
            _rcResponse = value
        End Set
    End Property

    ''' <summary>
    ''' Registers a new card with its payment details and reads the first returned row's
    ''' ResultMessage, eCardID and PaymentID into the response. A result with no rows still counts
    ''' as success, with an empty message and RechargeCardID and PaymentID left as they were.
    ''' </summary>
    Public Function AddRechargeCard() As Boolean
        Try
            Dim sResult As String = String.Empty
            ' NVarChar parameters in this method are created without a size, so ADO.NET sizes each
            ' one from the length of the value assigned.
            Dim prmArry(27) As SqlParameter
            Dim DR As SqlDataReader = Nothing
            prmArry(0) = New SqlParameter("@nvCardNumber", SqlDbType.NVarChar)
            prmArry(0).Value = _rcRequest.nvRechargeCardNumber
            prmArry(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
            prmArry(1).Value = _rcRequest.intOrganisationID
            prmArry(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            prmArry(2).Value = _rcRequest.intStageID
            prmArry(3) = New SqlParameter("@monAdditionalCharges", SqlDbType.Money)
            prmArry(3).Value = _rcRequest.monAdditionalCharges
            prmArry(4) = New SqlParameter("@monAdditionalTaxCharges", SqlDbType.Money)
            prmArry(4).Value = _rcRequest.monAdditionalTaxCharges
            prmArry(5) = New SqlParameter("@monAmount", SqlDbType.Money)
            prmArry(5).Value = _rcRequest.monAmount
            prmArry(6) = New SqlParameter("@monBalance", SqlDbType.Money)
            prmArry(6).Value = _rcRequest.monBalance
            prmArry(7) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            prmArry(7).Value = _rcRequest.intAttendantID
            prmArry(8) = New SqlParameter("@strNotes", SqlDbType.NVarChar)
            ' Notes are passed as they are here, unlike the stage methods below, which turn an
            ' empty or missing note into SQL NULL.
            prmArry(8).Value = _rcRequest.strNotes
            prmArry(9) = New SqlParameter("@inteCardTypeID", SqlDbType.Int)
            prmArry(9).Value = _rcRequest.intRechargeCardTypeID
            prmArry(10) = New SqlParameter("@Name", SqlDbType.NVarChar)
            prmArry(10).Value = _rcRequest.Name
            prmArry(11) = New SqlParameter("@Phone", SqlDbType.NVarChar)
            prmArry(11).Value = _rcRequest.Phone
            prmArry(12) = New SqlParameter("@Nationality", SqlDbType.NVarChar)
            prmArry(12).Value = _rcRequest.Nationality
            prmArry(13) = New SqlParameter("@Language", SqlDbType.NVarChar)
            prmArry(13).Value = _rcRequest.Language
            prmArry(14) = New SqlParameter("@intPaymentTypeID", SqlDbType.Int)
            prmArry(14).Value = _rcRequest.intPaymentTypeID
            prmArry(15) = New SqlParameter("@nvCarNumber", SqlDbType.NVarChar)
            prmArry(15).Value = _rcRequest.nvCreditCardNumber
            prmArry(16) = New SqlParameter("@nvAuthCode", SqlDbType.NVarChar)
            prmArry(16).Value = _rcRequest.nvAuthCode
            prmArry(17) = New SqlParameter("@nvChequeNumber", SqlDbType.NVarChar)
            prmArry(17).Value = _rcRequest.nvChequeNumber
            prmArry(19) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
            prmArry(19).Value = _rcRequest.nvLocaleID
            prmArry(20) = New SqlParameter("@intCardTypeID", SqlDbType.Int)
            prmArry(20).Value = _rcRequest.intCreditCardTypeID
            prmArry(21) = New SqlParameter("@dtPaymentDate", SqlDbType.DateTime)
            prmArry(21).Value = _rcRequest.dtPaymentDate
            prmArry(22) = New SqlParameter("@intLocationID", SqlDbType.Int)
            ' A location ID of 0 means no location: 0 is sent as SQL NULL, while for example 7 is
            ' sent as 7.
            If _rcRequest.intLocationID = 0 Then
                prmArry(22).Value = DBNull.Value
            Else
                prmArry(22).Value = _rcRequest.intLocationID
            End If

            ' The expiry is sent as text in an NVarChar(20) parameter, so no date conversion
            ' happens on this side; longer text is cut to 20 characters.
            prmArry(23) = New SqlParameter("@dtCardExpiryDate", SqlDbType.NVarChar, 20)
            prmArry(23).Value = _rcRequest.nvRechargeCardExpiry
            prmArry(24) = New SqlParameter("@nvCardCVC", SqlDbType.NVarChar, 30)
            prmArry(24).Value = _rcRequest.nvRechargeCardCVC
            prmArry(25) = New SqlParameter("@nvEmirateID", SqlDbType.NVarChar, 50)
            prmArry(25).Value = _rcRequest.nvEmirateID
            prmArry(26) = New SqlParameter("@nvInfoCommResponse", SqlDbType.NVarChar, 1000)
            prmArry(26).Value = _rcRequest.nvInfoCommResponse
            prmArry(27) = New SqlParameter("@isSuccess", SqlDbType.Bit)
            prmArry(27).Value = _rcRequest.isSuccess

            Try
                ' Only the first row of the first result set is used; any further rows or result
                ' sets are ignored.
                DR = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RC_AddRechargeCard]", prmArry)
                If DR.HasRows Then
                    DR.Read()
                    sResult = DR.Item("ResultMessage").ToString
                    ' CStr then Integer.Parse: a NULL column makes CStr throw and a non-numeric
                    ' value makes Parse throw, and either lands in the generic handler as "111"
                    ' even though the procedure already ran. If only PaymentID fails,
                    ' RechargeCardID has already been updated.
                    _rcResponse.RechargeCardID = Integer.Parse(CStr(DR.Item("eCardID")))
                    _rcResponse.PaymentID = Integer.Parse(CStr(DR.Item("PaymentID")))
                End If
                ' Success is reported even when no row came back, in which case ErrorMessage is
                ' the empty sResult.
                _rcResponse.ErrorCode = "000"
                _rcResponse.ErrorMessage = sResult
                ' Exit Try leaves the block, but the Finally below still runs.
                Exit Try
            Catch ex As SqlException
                ' The server's error number becomes the code as text, e.g. Number 50000 gives
                ' "50000", which callers can tell apart from "000" and "111".
                _rcResponse.ErrorCode = CStr(ex.Number)
                _rcResponse.ErrorMessage = ex.Message
            Catch ex1 As Exception
                _rcResponse.ErrorCode = "111"
                _rcResponse.ErrorMessage = ex1.Message
            Finally
                ' Closing in Finally releases the reader on every path, including after a
                ' conversion failure; DR stays Nothing if ExecuteReader itself threw.
                If DR IsNot Nothing Then DR.Close()
                prmArry = Nothing
            End Try
        Catch ex As Exception

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sends the card's next stage from intStageID, with status, description, event and operation
    ''' IDs, to GTKT_SP_RC_ActivateCard and stores the scalar it returns as ErrorMessage. UndoCard
    ''' and DeActivateCard build the same thirteen parameters and differ only in the procedure they
    ''' call.
    ''' </summary>
    Public Function ActivateCard() As Boolean
        Dim parms(13) As SqlParameter
        ' Parameter building sits outside the Try, so an exception here propagates to the caller
        ' instead of being written into rcResponse.
        parms(0) = New SqlParameter("@intCardID", SqlDbType.Int)
        parms(0).Value = _rcRequest.intRechargeCardID
        parms(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        parms(1).Value = _rcRequest.intAttendantID
        parms(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' Nothing and "" both become SQL NULL, so the procedure never receives an empty note.
        If String.IsNullOrEmpty(_rcRequest.strNotes) Then
            parms(2).Value = DBNull.Value
        Else
            parms(2).Value = _rcRequest.strNotes
        End If
        parms(3) = New SqlParameter("@intNextStageId", SqlDbType.Int)
        parms(3).Value = _rcRequest.intStageID
        parms(4) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' IIf evaluates both branches and returns Object; a reason ID of 0 is sent as NULL and any
        ' other value as itself, e.g. 3 stays 3.
        parms(4).Value = IIf(_rcRequest.intReasonID = 0, DBNull.Value, _rcRequest.intReasonID)
        ' With fixed sizes, SqlParameter cuts input longer than 50 characters for status or 200
        ' for the description before sending it.
        parms(5) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        parms(5).Value = _rcRequest.nvStatus
        parms(6) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        parms(6).Value = _rcRequest.strDescCol
        parms(7) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        parms(7).Value = _rcRequest.intEventDescID
        parms(8) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        parms(8).Value = _rcRequest.intEventTypeID
        parms(9) = New SqlParameter("@intOperationID", SqlDbType.Int)
        parms(9).Value = _rcRequest.intOperationID
        parms(10) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        parms(10).Value = _rcRequest.nvLocaleID
        parms(11) = New SqlParameter("@nvInfoCommResponse", SqlDbType.NVarChar, 1000)
        parms(11).Value = _rcRequest.nvInfoCommResponse
        parms(12) = New SqlParameter("@isSuccess", SqlDbType.Bit)
        parms(12).Value = _rcRequest.isSuccess
        Try
            ' ExecuteScalar yields the first column of the first row; if that value is SQL NULL,
            ' CStr on DBNull throws and the generic handler reports "111".
            Dim strMsg As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RC_ActivateCard]", parms))
            ' "000" is set only after the procedure returned without raising an error.
            rcResponse.ErrorCode = "000"
            rcResponse.ErrorMessage = strMsg
        Catch SqlExp As SqlException
            Dim StoreProcError As String = SqlExp.Message
            ' A RAISERROR or constraint failure inside the procedure arrives here, so its number
            ' and text replace any earlier response values.
            rcResponse.ErrorCode = CStr(SqlExp.Number)
            rcResponse.ErrorMessage = SqlExp.Message
        Catch exp As Exception
            rcResponse.ErrorCode = "111"
            rcResponse.ErrorMessage = exp.Message
        Finally
            ' Setting the array to Nothing only drops this local reference; the parameters were
            ' already sent.
            parms = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same inputs, NULL rules and response handling as ActivateCard, sent to GTKT_SP_RC_UndoCard
    ''' instead.
    ''' </summary>
    Public Function UndoCard() As Boolean
        Dim parms(13) As SqlParameter
        parms(0) = New SqlParameter("@intCardID", SqlDbType.Int)
        parms(0).Value = _rcRequest.intRechargeCardID
        parms(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        parms(1).Value = _rcRequest.intAttendantID
        parms(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        If String.IsNullOrEmpty(_rcRequest.strNotes) Then
            parms(2).Value = DBNull.Value
        Else
            parms(2).Value = _rcRequest.strNotes
        End If
        parms(3) = New SqlParameter("@intNextStageId", SqlDbType.Int)
        parms(3).Value = _rcRequest.intStageID
        parms(4) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' As in ActivateCard, a reason ID of 0 travels as NULL.
        parms(4).Value = IIf(_rcRequest.intReasonID = 0, DBNull.Value, _rcRequest.intReasonID)
        parms(5) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        parms(5).Value = _rcRequest.nvStatus
        parms(6) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        parms(6).Value = _rcRequest.strDescCol
        parms(7) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        parms(7).Value = _rcRequest.intEventDescID
        parms(8) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        parms(8).Value = _rcRequest.intEventTypeID
        parms(9) = New SqlParameter("@intOperationID", SqlDbType.Int)
        parms(9).Value = _rcRequest.intOperationID
        parms(10) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        parms(10).Value = _rcRequest.nvLocaleID
        parms(11) = New SqlParameter("@nvInfoCommResponse", SqlDbType.NVarChar, 1000)
        parms(11).Value = _rcRequest.nvInfoCommResponse
        parms(12) = New SqlParameter("@isSuccess", SqlDbType.Bit)
        parms(12).Value = _rcRequest.isSuccess
        Try
            ' The returned scalar becomes ErrorMessage; a NULL result makes CStr throw and yields
            ' "111".
            Dim strMsg As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RC_UndoCard]", parms))
            _rcResponse.ErrorCode = "000"
            _rcResponse.ErrorMessage = strMsg
        Catch SqlExp As SqlException
            Dim StoreProcError As String = SqlExp.Message
            _rcResponse.ErrorCode = CStr(SqlExp.Number)
            _rcResponse.ErrorMessage = SqlExp.Message
        Catch exp As Exception
            _rcResponse.ErrorCode = "111"
            _rcResponse.ErrorMessage = exp.Message
        Finally
            parms = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same inputs, NULL rules and response handling as ActivateCard, sent to
    ''' GTKT_SP_RC_DeActivateCard instead.
    ''' </summary>
    Public Function DeActivateCard() As Boolean
        Dim parms(13) As SqlParameter
        parms(0) = New SqlParameter("@intCardID", SqlDbType.Int)
        parms(0).Value = _rcRequest.intRechargeCardID
        parms(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        parms(1).Value = _rcRequest.intAttendantID
        parms(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        If String.IsNullOrEmpty(_rcRequest.strNotes) Then
            parms(2).Value = DBNull.Value
        Else
            parms(2).Value = _rcRequest.strNotes
        End If
        parms(3) = New SqlParameter("@intNextStageId", SqlDbType.Int)
        parms(3).Value = _rcRequest.intStageID
        parms(4) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 travels as NULL; any other value is sent unchanged.
        parms(4).Value = IIf(_rcRequest.intReasonID = 0, DBNull.Value, _rcRequest.intReasonID)
        parms(5) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        parms(5).Value = _rcRequest.nvStatus
        parms(6) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        parms(6).Value = _rcRequest.strDescCol
        parms(7) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        parms(7).Value = _rcRequest.intEventDescID
        parms(8) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        parms(8).Value = _rcRequest.intEventTypeID
        parms(9) = New SqlParameter("@intOperationID", SqlDbType.Int)
        parms(9).Value = _rcRequest.intOperationID
        parms(10) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        parms(10).Value = _rcRequest.nvLocaleID
        parms(11) = New SqlParameter("@nvInfoCommResponse", SqlDbType.NVarChar, 1000)
        parms(11).Value = _rcRequest.nvInfoCommResponse
        parms(12) = New SqlParameter("@isSuccess", SqlDbType.Bit)
        parms(12).Value = _rcRequest.isSuccess
        Try
            ' Errors raised by the procedure surface as SqlException and become the numeric code
            ' below.
            Dim strMsg As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RC_DeActivateCard]", parms))
            _rcResponse.ErrorCode = "000"
            _rcResponse.ErrorMessage = strMsg
        Catch SqlExp As SqlException
            Dim StoreProcError As String = SqlExp.Message
            _rcResponse.ErrorCode = CStr(SqlExp.Number)
            _rcResponse.ErrorMessage = SqlExp.Message
        Catch exp As Exception
            _rcResponse.ErrorCode = "111"
            _rcResponse.ErrorMessage = exp.Message
        Finally
            parms = Nothing
        End Try
        Return True
    End Function

    Public Function ModifyModeOfPayment() As Boolean
        Dim parms(14) As SqlParameter
        parms(0) = New SqlParameter("@intObjectID", SqlDbType.Int)
        parms(0).Value = _rcRequest.intRechargeCardID
        parms(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        parms(1).Value = _rcRequest.intAttendantID
        parms(2) = New SqlParameter("@intPaymentTypeID", SqlDbType.Int)
        parms(2).Value = _rcRequest.intPaymentTypeID
        ' Card number, cheque number and auth code are capped at 20 characters; longer input is
        ' truncated rather than rejected on this side.
        parms(3) = New SqlParameter("@nvCardNumber", SqlDbType.NVarChar, 20)
        parms(3).Value = _rcRequest.nvCreditCardNumber
        parms(4) = New SqlParameter("@intCardTypeID", SqlDbType.Int)
        parms(4).Value = _rcRequest.intCreditCardTypeID
        parms(5) = New SqlParameter("@nvChequeNumber", SqlDbType.NVarChar, 20)
        parms(5).Value = _rcRequest.nvChequeNumber
        parms(6) = New SqlParameter("@nvAuthCode", SqlDbType.NVarChar, 20)
        parms(6).Value = _rcRequest.nvAuthCode
        parms(7) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        parms(7).Value = _rcRequest.intEventDescID
        parms(8) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        parms(8).Value = _rcRequest.intEventTypeID
        parms(9) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        parms(9).Value = _rcRequest.nvLocaleID
        parms(10) = New SqlParameter("@intPaymentID", SqlDbType.Int)
        ' The payment is read from the request, not from rcResponse.PaymentID; nothing in this
        ' class copies one into the other.
        parms(10).Value = _rcRequest.intPaymentID
        ' Notes here are NVarChar(1000) rather than NText as in the stage methods, so text past
        ' 1000 characters is cut.
        parms(11) = New SqlParameter("@strNotes", SqlDbType.NVarChar, 1000)
        If String.IsNullOrEmpty(_rcRequest.strNotes) Then
            parms(11).Value = DBNull.Value
        Else
            parms(11).Value = _rcRequest.strNotes
        End If
        parms(12) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL, matching the other methods.
        parms(12).Value = IIf(_rcRequest.intReasonID = 0, DBNull.Value, _rcRequest.intReasonID)
        parms(13) = New SqlParameter("@intOperationID", SqlDbType.Int)
        parms(13).Value = _rcRequest.intOperationID
        Try
            ' On success the procedure's scalar becomes the message; on failure the catch blocks
            ' below fill both fields.
            Dim strMsg As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RC_ModifyModeOfPayment]", parms))
            _rcResponse.ErrorCode = "000"
            _rcResponse.ErrorMessage = strMsg
        Catch SqlExp As SqlException
            Dim StoreProcError As String = SqlExp.Message
            _rcResponse.ErrorCode = CStr(SqlExp.Number)
            _rcResponse.ErrorMessage = SqlExp.Message
        Catch exp As Exception
            _rcResponse.ErrorCode = "111"
            _rcResponse.ErrorMessage = exp.Message
        Finally
            parms = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Adds credit to an existing card through GTKT_SP_RC_AddTopUp, reusing request fields under
    ''' other names: monAmount is the top-up amount and Phone the mobile number. From the first
    ''' returned row it takes ResultMessage and intPaymentID; RechargeCardID in the response is
    ''' never touched.
    ''' </summary>
    Public Function AddRechargeCardTopUp() As Boolean
        Try
            Dim sResult As String = String.Empty
            Dim prmArry(15) As SqlParameter
            Dim DR As SqlDataReader = Nothing
            prmArry(0) = New SqlParameter("@intRechargeCardID", SqlDbType.Int)
            prmArry(0).Value = _rcRequest.intRechargeCardID
            prmArry(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            prmArry(1).Value = _rcRequest.intAttendantID
            prmArry(2) = New SqlParameter("@monTopUpAmount", SqlDbType.Money)
            prmArry(2).Value = _rcRequest.monAmount
            prmArry(3) = New SqlParameter("@intPaymentTypeID", SqlDbType.Int)
            prmArry(3).Value = _rcRequest.intPaymentTypeID
            prmArry(4) = New SqlParameter("@nvCardNumber", SqlDbType.NVarChar)
            prmArry(4).Value = _rcRequest.nvCreditCardNumber
            prmArry(5) = New SqlParameter("@intCardTypeID", SqlDbType.Int)
            prmArry(5).Value = _rcRequest.intCreditCardTypeID
            prmArry(6) = New SqlParameter("@nvChequeNumber", SqlDbType.NVarChar)
            prmArry(6).Value = _rcRequest.nvChequeNumber
            prmArry(7) = New SqlParameter("@nvAuthCode", SqlDbType.NVarChar)
            prmArry(7).Value = _rcRequest.nvAuthCode
            prmArry(8) = New SqlParameter("@intEventDescID", SqlDbType.Int)
            prmArry(8).Value = _rcRequest.intEventDescID
            prmArry(9) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
            prmArry(9).Value = _rcRequest.intEventTypeID
            prmArry(10) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
            prmArry(10).Value = _rcRequest.nvLocaleID
            prmArry(11) = New SqlParameter("@strNotes", SqlDbType.NVarChar)
            ' Notes go through unchanged here, without the empty-to-NULL rule of the stage
            ' methods.
            prmArry(11).Value = _rcRequest.strNotes
            prmArry(12) = New SqlParameter("@nvMobileNumber", SqlDbType.NVarChar)
            prmArry(12).Value = _rcRequest.Phone
            prmArry(13) = New SqlParameter("@isSuccess", SqlDbType.Bit)
            prmArry(13).Value = _rcRequest.isSuccess
            prmArry(14) = New SqlParameter("@nvInfoCommResponse", SqlDbType.NVarChar)
            prmArry(14).Value = _rcRequest.nvInfoCommResponse

            Try
                DR = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RC_AddTopUp]", prmArry)
                If DR.HasRows Then
                    DR.Read()
                    sResult = DR.Item("ResultMessage").ToString
                    ' The column is intPaymentID here, not the PaymentID column AddRechargeCard
                    ' reads; a NULL or non-numeric value throws and is reported as "111".
                    _rcResponse.PaymentID = Integer.Parse(CStr(DR.Item("intPaymentID")))
                End If
                ' No returned row still means "000" with an empty message and the previous
                ' PaymentID kept.
                _rcResponse.ErrorCode = "000"
                _rcResponse.ErrorMessage = sResult
                Exit Try
            Catch ex As SqlException
                _rcResponse.ErrorCode = CStr(ex.Number)
                _rcResponse.ErrorMessage = ex.Message
            Catch ex1 As Exception
                _rcResponse.ErrorCode = "111"
                _rcResponse.ErrorMessage = ex1.Message
            Finally
                If DR IsNot Nothing Then DR.Close()
                prmArry = Nothing
            End Try
        Catch ex As Exception

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs GTKT_SP_RC_ResetNotWhiteListed for the dtFrom to dtTo range using only
    ''' rcResetNotWhiteListedCards, so rcRequest has no effect on it; the outcome still goes to the
    ''' shared rcResponse.
    ''' </summary>
    Public Function ResetNotWhiteListed() As Boolean
        Dim parms(6) As SqlParameter

        parms(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        parms(0).Value = _rcResetNotWhiteListedCards.intAttendantID

        parms(1) = New SqlParameter("@strNotes", SqlDbType.NVarChar, 1000)
        ' An empty or missing note is sent as SQL NULL; non-empty text is cut at 1000 characters.
        If String.IsNullOrEmpty(_rcResetNotWhiteListedCards.strNotes) Then
            parms(1).Value = DBNull.Value
        Else
            parms(1).Value = _rcResetNotWhiteListedCards.strNotes
        End If

        parms(2) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL, any other value unchanged.
        parms(2).Value = IIf(_rcResetNotWhiteListedCards.intReasonID = 0, DBNull.Value, _rcResetNotWhiteListedCards.intReasonID)

        parms(3) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        parms(3).Value = _rcResetNotWhiteListedCards.nvLocaleID

        parms(4) = New SqlParameter("@dtFrom", SqlDbType.DateTime)
        ' dtFrom and dtTo are passed as given; this method does not check that From comes before
        ' To.
        parms(4).Value = _rcResetNotWhiteListedCards.dtFrom

        parms(5) = New SqlParameter("@dtTo", SqlDbType.DateTime)
        parms(5).Value = _rcResetNotWhiteListedCards.dtTo

        Try
            ' The scalar the procedure returns becomes ErrorMessage when it completes without
            ' error.
            Dim strMsg As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RC_ResetNotWhiteListed]", parms))

            _rcResponse.ErrorCode = "000"
            _rcResponse.ErrorMessage = strMsg
        Catch SqlExp As SqlException
            Dim StoreProcError As String = SqlExp.Message
            _rcResponse.ErrorCode = CStr(SqlExp.Number)
            _rcResponse.ErrorMessage = SqlExp.Message
        Catch exp As Exception
            _rcResponse.ErrorCode = "111"
            _rcResponse.ErrorMessage = exp.Message
        Finally
            parms = Nothing
        End Try
        Return True
    End Function

#Region " IDisposable Support "
    ''' <summary>
    ''' Records that Dispose has run.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing branch is empty: the class releases nothing itself, so Dispose only sets
        ' the flag.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' The flag is set on every call, so a second Dispose does nothing further.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' SuppressFinalize tells the runtime not to queue a finalizer for this object; the class
        ' declares none.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
