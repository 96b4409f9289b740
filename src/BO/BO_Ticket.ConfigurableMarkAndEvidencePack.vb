' Ticket workflow actions copy the fields of a per-action request object held on the class into a
' SqlParameter array, run one stored procedure through SqlHelper, and write the outcome into a
' per-action response object. On success the response gets "000" and the procedure's scalar
' result; on a SqlException it gets a code and message translated from the server error. A
' separate payment path first loads processor settings for the ticket in _payPCNRequestInfo into
' private fields, and the card authorization routine then reads those fields, so the settings must
' be loaded before it runs. Each request object must be filled before its method runs. Exceptions
' other than SqlException, including any raised while the parameters are built, reach the caller
' and leave the response untouched.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports RealexPayments.RealAuth
Imports System.Web
Imports System.Configuration

Namespace BO
    Partial Public Class BO_Ticket
        Implements IDisposable


        ''' <summary>
        ''' Passes every field of _ConfigurableMarkRequestInfo to GTKT_SP_ConfigurableMark. The
        ''' response gets either the scalar result or a translated error code.
        ''' </summary>
        Public Sub ConfigurableMark()
            ' A VB array bound is the highest index, so (23) holds 24 parameters in slots 0 to 23,
            ' and all of them are filled below. Adding a parameter means raising the bound as
            ' well.
            Dim arParams(23) As SqlParameter
            arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            arParams(0).Value = _ConfigurableMarkRequestInfo.intAttendantId

            arParams(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            arParams(1).Value = _ConfigurableMarkRequestInfo.intTicketID

            arParams(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
            ' IIf evaluates both branches and then picks one. A field equal to Nothing (its type's
            ' default, so 0 for a number) goes to the procedure as NULL, which means 0 can never
            ' be sent as a real assignee.
            arParams(2).Value = IIf(_ConfigurableMarkRequestInfo.intUserAssignedTo = Nothing, DBNull.Value, _ConfigurableMarkRequestInfo.intUserAssignedTo)

            arParams(3) = New SqlParameter("@intStageId", SqlDbType.Int)
            arParams(3).Value = _ConfigurableMarkRequestInfo.intStageID

            arParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            arParams(4).Value = _ConfigurableMarkRequestInfo.dtEventDateTime

            arParams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
            arParams(5).Value = _ConfigurableMarkRequestInfo.strNotes

            arParams(6) = New SqlParameter("@intReasonId", SqlDbType.Int)
            ' The same default-to-NULL rule applies here, so a reason of 0 reaches the procedure
            ' as NULL.
            arParams(6).Value = IIf(_ConfigurableMarkRequestInfo.intReasonID = Nothing, Convert.DBNull, _ConfigurableMarkRequestInfo.intReasonID)

            arParams(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
            arParams(7).Value = _ConfigurableMarkRequestInfo.nvStatus

            arParams(8) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
            arParams(8).Value = _ConfigurableMarkRequestInfo.nvDesc

            arParams(9) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
            arParams(9).Value = _ConfigurableMarkRequestInfo.intEventTypeID

            arParams(10) = New SqlParameter("@intEventDescID", SqlDbType.Int)
            arParams(10).Value = _ConfigurableMarkRequestInfo.intEventDescID

            arParams(11) = New SqlParameter("@intNextStageID", SqlDbType.Int)
            arParams(11).Value = _ConfigurableMarkRequestInfo.intNextStageID

            arParams(12) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
            arParams(12).Value = _ConfigurableMarkRequestInfo.bitSaveStageID

            arParams(13) = New SqlParameter("@nvUpdateDateColumn", SqlDbType.NVarChar, 50)
            arParams(13).Value = _ConfigurableMarkRequestInfo.nvUpdateDateColumn

            arParams(14) = New SqlParameter("@dtUpdateDateColumnValue", SqlDbType.DateTime)
            arParams(14).Value = _ConfigurableMarkRequestInfo.dtUpdateDateColumnValue

            arParams(15) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            arParams(15).Value = _ConfigurableMarkRequestInfo.nvOperation

            arParams(16) = New SqlParameter("@intOperationID", SqlDbType.Int)
            arParams(16).Value = _ConfigurableMarkRequestInfo.intOperationId

            arParams(17) = New SqlParameter("@nv_MessageID", SqlDbType.NVarChar, 100)
            arParams(17).Value = _ConfigurableMarkRequestInfo.nvMessageID

            arParams(18) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
            arParams(18).Value = _ConfigurableMarkRequestInfo.nvLocaleID

            arParams(19) = New SqlParameter("@bitPayment", SqlDbType.Bit)
            arParams(19).Value = _ConfigurableMarkRequestInfo.bitPayment

            arParams(20) = New SqlParameter("@bitCalendarVisible", SqlDbType.Bit)
            arParams(20).Value = _ConfigurableMarkRequestInfo.bitCalendarVisible

            arParams(21) = New SqlParameter("@bitField1Visible", SqlDbType.Bit)
            arParams(21).Value = _ConfigurableMarkRequestInfo.bitField1Visible

            arParams(22) = New SqlParameter("@nvUpdateField1Column", SqlDbType.NVarChar, 50)
            arParams(22).Value = _ConfigurableMarkRequestInfo.nvUpdateField1Column

            arParams(23) = New SqlParameter("@nvField1ColumnValue", SqlDbType.NVarChar, 50)
            arParams(23).Value = _ConfigurableMarkRequestInfo.nvField1

            ' Only SqlException is caught. Any other failure leaves ConfigurableMarkResponseInfo
            ' unchanged and propagates to the caller.
            Try
                ' The scalar result is turned into a String by late-bound conversion, and that
                ' text becomes the success message.
                Dim strMessage As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ConfigurableMark]", arParams)
                ' Callers treat "000" as success; every branch of the Catch sets a different code.
                Me.ConfigurableMarkResponseInfo.ErrorCode = "000"
                Me.ConfigurableMarkResponseInfo.ErrorMessage = strMessage


            Catch ex As SqlException
                Dim sqlEx As SqlException = ex
                ' The procedure can raise a message in the form "code|text". Splitting on the pipe
                ' lets the code be tested apart from the text; for example, "002|Stage closed"
                ' gives Message(0) = "002" and Message(1) = "Stage closed".
                Dim Message() As String = sqlEx.Message.Split(New Char() {"|"c})
                Dim strError As String

                ' Only code "002" is matched on the part before the pipe. The other codes must
                ' make up the whole message, so "001|x" falls through to Case Else.
                If Message(0) = "002" Then
                    strError = "002"
                Else
                    strError = sqlEx.Message
                End If

                ' Known codes become a fixed code plus a short message key. Anything else keeps
                ' the server's own error number and full text.
                Select Case strError
                    Case "001"
                        _ConfigurableMarkResponseInfo.ErrorCode = "001"
                        _ConfigurableMarkResponseInfo.ErrorMessage = "ActionNotPermitted"
                    Case "100"
                        _ConfigurableMarkResponseInfo.ErrorCode = "100"
                        _ConfigurableMarkResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                    Case "002"
                        _ConfigurableMarkResponseInfo.ErrorCode = "002"
                        ' For "002", the text after the first pipe becomes the message returned to
                        ' the caller, and any later pipe-separated segments are dropped.
                        _ConfigurableMarkResponseInfo.ErrorMessage = Message(1)
                    Case Else
                        ' ex.Number is the integer SQL Server error number, stored in ErrorCode in
                        ' place of one of the three-character codes above.
                        _ConfigurableMarkResponseInfo.ErrorCode = ex.Number
                        _ConfigurableMarkResponseInfo.ErrorMessage = ex.Message
                End Select
            Finally
                ' This runs on both success and failure, and it only clears the local reference to
                ' the array.
                arParams = Nothing
            End Try
        End Sub


        ''' <summary>
        ''' Passes _EvidencePackRequestInfo to GTKT_SP_EvidencePack: stage data, ten evidence bit
        ''' flags, case and appellant details, and an optional attachment. The outcome is recorded
        ''' in the evidence pack response.
        ''' </summary>
        Public Sub EvidencePack()
            ' A bound of 32 gives 33 slots, indices 0 to 32, and each one is assigned below.
            Dim arParams(32) As SqlParameter
            arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            arParams(0).Value = _EvidencePackRequestInfo.intAttendantId

            arParams(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            arParams(1).Value = _EvidencePackRequestInfo.intTicketID

            arParams(2) = New SqlParameter("@intStageId", SqlDbType.Int)
            arParams(2).Value = _EvidencePackRequestInfo.intStageID

            arParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            arParams(3).Value = _EvidencePackRequestInfo.dtEventDateTime

            arParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            arParams(4).Value = _EvidencePackRequestInfo.strNotes

            arParams(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
            ' A reason equal to Nothing (0 for a number) is sent as NULL, as in the other actions.
            arParams(5).Value = IIf(_EvidencePackRequestInfo.intReasonID = Nothing, Convert.DBNull, _EvidencePackRequestInfo.intReasonID)

            arParams(6) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
            arParams(6).Value = _EvidencePackRequestInfo.nvStatus

            arParams(7) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
            arParams(7).Value = _EvidencePackRequestInfo.nvDesc

            arParams(8) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
            arParams(8).Value = _EvidencePackRequestInfo.intEventTypeID

            arParams(9) = New SqlParameter("@intEventDescID", SqlDbType.Int)
            arParams(9).Value = _EvidencePackRequestInfo.intEventDescID

            arParams(10) = New SqlParameter("@intNextStageID", SqlDbType.Int)
            arParams(10).Value = _EvidencePackRequestInfo.intNextStageID

            arParams(11) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
            arParams(11).Value = _EvidencePackRequestInfo.bitSaveStageID

            arParams(12) = New SqlParameter("@intOperationID", SqlDbType.Int)
            arParams(12).Value = _EvidencePackRequestInfo.intOperationId

            arParams(13) = New SqlParameter("@bitPayment", SqlDbType.Bit)
            arParams(13).Value = _EvidencePackRequestInfo.bitPayment

            arParams(14) = New SqlParameter("@bitEvidA", SqlDbType.Bit)
            arParams(14).Value = _EvidencePackRequestInfo.bitEvidA

            arParams(15) = New SqlParameter("@bitEvidB", SqlDbType.Bit)
            arParams(15).Value = _EvidencePackRequestInfo.bitEvidB

            arParams(16) = New SqlParameter("@bitEvidC", SqlDbType.Bit)
            arParams(16).Value = _EvidencePackRequestInfo.bitEvidC

            arParams(17) = New SqlParameter("@bitEvidD", SqlDbType.Bit)
            arParams(17).Value = _EvidencePackRequestInfo.bitEvidD

            arParams(18) = New SqlParameter("@bitEvidE", SqlDbType.Bit)
            arParams(18).Value = _EvidencePackRequestInfo.bitEvidE

            arParams(19) = New SqlParameter("@bitEvidF", SqlDbType.Bit)
            arParams(19).Value = _EvidencePackRequestInfo.bitEvidF

            arParams(20) = New SqlParameter("@bitEvidG", SqlDbType.Bit)
            arParams(20).Value = _EvidencePackRequestInfo.bitEvidG

            arParams(21) = New SqlParameter("@bitEvidH", SqlDbType.Bit)
            arParams(21).Value = _EvidencePackRequestInfo.bitEvidH

            arParams(22) = New SqlParameter("@bitEvidI", SqlDbType.Bit)
            arParams(22).Value = _EvidencePackRequestInfo.bitEvidI

            arParams(23) = New SqlParameter("@bitEvidJ", SqlDbType.Bit)
            arParams(23).Value = _EvidencePackRequestInfo.bitEvidJ

            arParams(24) = New SqlParameter("@nvCaseNumber", SqlDbType.NVarChar, 50)
            arParams(24).Value = _EvidencePackRequestInfo.nvCaseNumber

            arParams(25) = New SqlParameter("@dtCaseHearingdt", SqlDbType.DateTime)
            ' The hearing date is nullable. When it has no value, the parameter is given
            ' DBNull.Value explicitly so the procedure receives NULL.
            If _EvidencePackRequestInfo.dtCaseHearingdt.HasValue Then
                arParams(25).Value = _EvidencePackRequestInfo.dtCaseHearingdt
            Else
                arParams(25).Value = DBNull.Value
            End If

            arParams(26) = New SqlParameter("@nvAddressType", SqlDbType.NVarChar, 100)
            arParams(26).Value = _EvidencePackRequestInfo.nvAppellantAddressType

            arParams(27) = New SqlParameter("@nvSelectedName", SqlDbType.NVarChar, 100)
            arParams(27).Value = _EvidencePackRequestInfo.nvSelectedName

            arParams(28) = New SqlParameter("@nvTypeOfAppeal", SqlDbType.NVarChar, 20)
            arParams(28).Value = _EvidencePackRequestInfo.nvTypeOfAppeal

            arParams(29) = New SqlParameter("@nvAppellantSurname", SqlDbType.NVarChar, 100)
            arParams(29).Value = _EvidencePackRequestInfo.nvAppellantSurname

            arParams(30) = New SqlParameter("@nvAppellantInitials", SqlDbType.NVarChar, 100)
            arParams(30).Value = _EvidencePackRequestInfo.nvAppellantInitials

            arParams(31) = New SqlParameter("@bin_Attachment", SqlDbType.Image)
            ' The attachment arrives as Base64 text and is decoded to bytes for the Image
            ' parameter; every 4 Base64 characters yield up to 3 bytes, so 400 characters give at
            ' most 300 bytes. Nothing and an empty string both become NULL. Decoding happens
            ' before the Try, so malformed Base64 throws FormatException to the caller and no
            ' procedure call is made.
            If Not IsNothing(_EvidencePackRequestInfo.binAttachement) Then
                If Not _EvidencePackRequestInfo.binAttachement.Equals(String.Empty) Then
                    arParams(31).Value = Convert.FromBase64String(_EvidencePackRequestInfo.binAttachement)
                Else
                    arParams(31).Value = Convert.DBNull
                End If
            Else
                arParams(31).Value = Convert.DBNull
            End If

            arParams(32) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 100)
            ' The original file name follows the same rule as the attachment: Nothing or an empty
            ' string is sent as NULL, and any other value is sent as given.
            If Not _EvidencePackRequestInfo.nvOriginalFileName Is Nothing Then
                If Not _EvidencePackRequestInfo.nvOriginalFileName.Equals(String.Empty) Then
                    arParams(32).Value = _EvidencePackRequestInfo.nvOriginalFileName
                Else
                    arParams(32).Value = Convert.DBNull
                End If
            Else
                arParams(32).Value = Convert.DBNull
            End If

            ' As in ConfigurableMark, success stores "000" and the procedure's scalar result.
            Try
                Dim strMessage As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_EvidencePack]", arParams)
                Me.EvidencePackResponseInfo.ErrorCode = "000"
                Me.EvidencePackResponseInfo.ErrorMessage = strMessage


            Catch ex As SqlException
                Dim sqlEx As SqlException = ex

                ' Unlike ConfigurableMark, the message is not split on a pipe. A "002|..." message
                ' therefore reaches Case Else and keeps the server number and full text. The two
                ' known codes map to full sentences rather than message keys.
                Select Case sqlEx.Message
                    Case "001"
                        _EvidencePackResponseInfo.ErrorCode = "001"
                        _EvidencePackResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                    Case "100"
                        _EvidencePackResponseInfo.ErrorCode = "100"
                        _EvidencePackResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Else
                        _EvidencePackResponseInfo.ErrorCode = ex.Number
                        _EvidencePackResponseInfo.ErrorMessage = ex.Message
                End Select
            Finally
                arParams = Nothing
            End Try
        End Sub

        'Fetches the payment related details from DB based on processor name
        Public Function getPaymentInformationByProcessorName(intSourceTypeID As Integer) As Boolean

            ' Bound 4 gives five parameters. The ticket ID is read from _payPCNRequestInfo, so
            ' that object must be filled first, and the organisation is always passed as 0.
            Dim arParams(4) As SqlParameter

            arParams(0) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
            arParams(0).Value = "getPaymentInformationByProcessorName"

            arParams(1) = New SqlParameter("@intObjectID", SqlDbType.Int)
            arParams(1).Value = _payPCNRequestInfo.intTicketID

            arParams(2) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
            arParams(2).Value = 0

            arParams(3) = New SqlParameter("@nvProcessorName", SqlDbType.NVarChar, 50)
            ' AppSettings returns Nothing for a missing key, so ToString would throw
            ' NullReferenceException. The "ProcessorName" setting must therefore exist in
            ' configuration.
            arParams(3).Value = System.Configuration.ConfigurationManager.AppSettings("ProcessorName").ToString()

            arParams(4) = New SqlParameter("@intSourceType", SqlDbType.Int)
            arParams(4).Value = intSourceTypeID

            Using drpayment As SqlDataReader = SqlHelper.ExecuteReader(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PaymentThirdPartyInterfaceDetails]", arParams)
                ' Only the first row is read, and any further rows are ignored. With no rows the
                ' function returns False, and all the payment fields keep whatever values they
                ' held before.
                If drpayment.HasRows Then
                    drpayment.Read()
                    ' Integer.Parse throws if the column is NULL or not numeric text, and in that
                    ' case the fields set before the failing line keep their new values.
                    _intProcessorID = Integer.Parse(drpayment("int_ProcessorID").ToString())
                    _nvPaymentServerUrl = drpayment("nv_PaymentServerUrl").ToString()
                    _nvPayUrl = drpayment("nv_PayUrl").ToString()
                    _nvMerchantID = drpayment("nv_MerchantID").ToString()
                    _nvAccountLogon = drpayment("nv_AccountLogon").ToString()
                    _nvSharedSecret = drpayment("nv_SharedSecret").ToString()
                    _nvLocationName = drpayment("nv_LocationName").ToString()
                    _nvCustomerName = drpayment("nv_CustomerName").ToString()
                    _nvCurrencyCode = drpayment("nv_CurrencyCode").ToString()
                    _intVerificationTimeout = Integer.Parse(drpayment.Item("int_VerificationTimeout"))
                    ' _intSmallestUnit scales amounts in sampleQuickAuth. For example, 100 turns a
                    ' total of 12.50 into 1250 units.
                    _intSmallestUnit = Integer.Parse(drpayment.Item("int_SmallestUnit"))
                    _nvnormalPassword = drpayment("nv_normalPassword").ToString()
                    _nvrebatePassword = drpayment("nv_rebatePassword").ToString()
                    _nvrefundPassword = drpayment("nv_refundPassword").ToString()
                    ' Returning from inside Using still disposes the reader before control leaves
                    ' the function.
                    Return True
                End If
                Return False
            End Using

        End Function

        ''' <summary>
        ''' Builds a card and an order ID from reqInfo, then asks the payment server to authorize
        ''' the scaled total. It uses the merchant, password, URL, currency and unit fields filled
        ''' by getPaymentInformationByProcessorName, and returns the response without inspecting it.
        ''' </summary>
        Private Function sampleQuickAuth(reqInfo As payPCNRequestInfo) As TransactionResponse

            ' The expiry is sent as MMYY. A one-character month gets a leading zero, and the year
            ' keeps only the characters from index 2 on, so month "5" with year 2027 gives "0527".
            ' The year is therefore expected to have four digits, and a Nothing month throws on
            ' Length.
            Dim realexCard As New CreditCard(reqInfo.nvCardType, reqInfo.nvCardNumber, IIf(reqInfo.nvCardExpiryMonth.Length = 2, reqInfo.nvCardExpiryMonth, "0" + reqInfo.nvCardExpiryMonth) & reqInfo.nvCardExpiryYear.ToString().Substring(2), reqInfo.nvPayeeName, reqInfo.nvCardSecurityNumber, 1)
            ' The order ID joins the local time to the second, the ticket ID and a fixed "-00"
            ' suffix. For ticket 12345 this gives the form yyyyMMddHHmmss-12345-00 with the
            ' timestamp filled in.
            Dim orderID As String = DateTime.Now.ToString("yyyyMMddHHmmss") & "-" & reqInfo.intTicketID & "-00"

            ' The merchant ID, the three passwords and the server URL come from the private
            ' fields. If the settings lookup returned False or was never called, these are
            ' whatever the fields held before.
            Dim request As TransactionRequest = New TransactionRequest(_nvMerchantID, _nvnormalPassword, _nvrebatePassword, _nvrefundPassword, _nvPaymentServerUrl)
            Dim response As TransactionResponse
            ' The total is scaled by _intSmallestUnit before conversion; a fractional result is
            ' rounded and a negative one throws OverflowException.
            response = request.Authorize("internet", orderID, _nvCurrencyCode, Convert.ToUInt32(reqInfo.monPaymentTotal * _intSmallestUnit), realexCard)

            Return response

        End Function

        ''' <summary>
        ''' Passes _ConfigurableAssignRequestInfo to GTKT_SP_ConfigurableAssign. Like
        ''' ConfigurableMark, it uses "000" plus the scalar result on success and translated codes
        ''' on SqlException.
        ''' </summary>
        Public Sub ConfigurableAssign()
            Dim arParams(21) As SqlParameter
            arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            arParams(0).Value = _ConfigurableAssignRequestInfo.intAttendantId

            arParams(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            arParams(1).Value = _ConfigurableAssignRequestInfo.intTicketID

            arParams(2) = New SqlParameter("@intStageId", SqlDbType.Int)
            arParams(2).Value = _ConfigurableAssignRequestInfo.intStageID

            arParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            arParams(3).Value = _ConfigurableAssignRequestInfo.dtEventDateTime

            arParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            arParams(4).Value = _ConfigurableAssignRequestInfo.strNotes

            arParams(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
            ' A reason equal to Nothing (0 for a number) goes to the procedure as NULL.
            arParams(5).Value = IIf(_ConfigurableAssignRequestInfo.intReasonID = Nothing, Convert.DBNull, _ConfigurableAssignRequestInfo.intReasonID)

            arParams(6) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
            arParams(6).Value = _ConfigurableAssignRequestInfo.nvStatus

            arParams(7) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
            arParams(7).Value = _ConfigurableAssignRequestInfo.intEventTypeID

            arParams(8) = New SqlParameter("@intEventDescID", SqlDbType.Int)
            arParams(8).Value = _ConfigurableAssignRequestInfo.intEventDescID

            arParams(9) = New SqlParameter("@intNextStageID", SqlDbType.Int)
            arParams(9).Value = _ConfigurableAssignRequestInfo.intNextStageID

            arParams(10) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
            arParams(10).Value = _ConfigurableAssignRequestInfo.bitSaveStageID

            arParams(11) = New SqlParameter("@nvUpdateIDColumn", SqlDbType.NVarChar, 100)
            arParams(11).Value = _ConfigurableAssignRequestInfo.nvUpdateIDColumn

            arParams(12) = New SqlParameter("@intUpdateIDColumnValue", SqlDbType.Int)
            ' An update-ID value equal to Nothing (0 for a number) is sent as NULL, so 0 can never
            ' be passed as an actual value alongside nvUpdateIDColumn.
            arParams(12).Value = IIf(_ConfigurableAssignRequestInfo.intUpdateIDColumnValue = Nothing, Convert.DBNull, _ConfigurableAssignRequestInfo.intUpdateIDColumnValue)

            arParams(13) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            arParams(13).Value = _ConfigurableAssignRequestInfo.nvOperation

            arParams(14) = New SqlParameter("@intOperationID", SqlDbType.Int)
            arParams(14).Value = _ConfigurableAssignRequestInfo.intOperationId

            arParams(15) = New SqlParameter("@nv_MessageID", SqlDbType.NVarChar, 100)
            arParams(15).Value = _ConfigurableAssignRequestInfo.nvMessageID

            arParams(16) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 10)
            arParams(16).Value = _ConfigurableAssignRequestInfo.nvLocaleID

            arParams(17) = New SqlParameter("@bitPayment", SqlDbType.Bit)
            arParams(17).Value = _ConfigurableAssignRequestInfo.bitPayment

            arParams(18) = New SqlParameter("@bitResetCurrentAssignment", SqlDbType.Bit)
            arParams(18).Value = _ConfigurableAssignRequestInfo.bitResetCurrentAssignment

            arParams(19) = New SqlParameter("@UpdateEventXML", SqlDbType.NVarChar, 200)
            arParams(19).Value = _ConfigurableAssignRequestInfo.UpdateEventXML

            arParams(20) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
            arParams(20).Value = _ConfigurableAssignRequestInfo.nvDesc

            ' Only SqlException is handled. Other exceptions leave ConfigurableAssignResponseInfo
            ' as it was and reach the caller.
            Try
                Dim strMessage As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ConfigurableAssign]", arParams)
                Me.ConfigurableAssignResponseInfo.ErrorCode = "000"
                Me.ConfigurableAssignResponseInfo.ErrorMessage = strMessage


            Catch ex As SqlException
                Dim sqlEx As SqlException = ex

                ' The whole message is compared, with no pipe splitting. Only an exact "001",
                ' "100" or "110" maps to a message key, and "110" is a code the other two actions
                ' do not translate.
                Select Case sqlEx.Message
                    Case "001"
                        _ConfigurableAssignResponseInfo.ErrorCode = "001"
                        _ConfigurableAssignResponseInfo.ErrorMessage = "ActionNotPermitted"
                    Case "100"
                        _ConfigurableAssignResponseInfo.ErrorCode = "100"
                        _ConfigurableAssignResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                    Case "110"
                        _ConfigurableAssignResponseInfo.ErrorCode = "110"
                        _ConfigurableAssignResponseInfo.ErrorMessage = "WSInvOperParameters"
                    Case Else
                        ' Unrecognised errors keep the integer SQL Server error number as the code
                        ' and the server's full text as the message.
                        _ConfigurableAssignResponseInfo.ErrorCode = ex.Number
                        _ConfigurableAssignResponseInfo.ErrorMessage = ex.Message
                End Select
            Finally
                arParams = Nothing
            End Try
        End Sub

    End Class
End Namespace
