' Each public method reads a request object held in a private field of BO_Ticket, loads its values
' into a fixed array of SqlParameter objects, and runs one stored procedure through
' SqlHelper.ExecuteScalar on BO_Common.strConnStr. The outcome goes into the matching response
' object rather than being thrown from the database call. On success ErrorCode is "000" and
' ErrorMessage holds the scalar the procedure returned. A SqlException whose message is a short
' code such as "001" or "100" is turned into fixed text; other SQL errors pass on their number and
' message, and any other exception inside the Try gives "111". Callers must fill the request field
' before the call and read the response field afterwards; optional IDs given as 0 are sent to the
' database as NULL.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Ticket
    Implements System.IDisposable
#Region "Private Properties"

#End Region
#Region "Methods"

#Region "MarkStatutoryDecReceived"
    ''' <summary>
    ''' Sends ten values from _MarkStatutoryDecReceivedRequestInfo to
    ''' GTKT_SP_MarkStatutoryDecReceived and records the result in
    ''' _MarkStatutoryDecReceivedResponseInfo. The parameters are built before the Try, so a failure
    ''' while reading the request is not turned into a response code.
    ''' </summary>
    Public Sub MarkStatutoryDecReceived()

        ' An upper bound of 9 gives ten slots, indexes 0 to 9, and each is filled below. With
        ' CommandType.StoredProcedure the values bind to the procedure by their @ names, not by
        ' their place in the array.
        Dim params(9) As SqlClient.SqlParameter

        params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _MarkStatutoryDecReceivedRequestInfo.intAttendantId

        params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        params(1).Value = _MarkStatutoryDecReceivedRequestInfo.intTicketID

        params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        params(2).Value = _MarkStatutoryDecReceivedRequestInfo.intStageID

        params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(3).Value = _MarkStatutoryDecReceivedRequestInfo.dtEventDateTime

        params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(4).Value = _MarkStatutoryDecReceivedRequestInfo.strNotes

        params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 means no reason and is sent as NULL, so 0 becomes NULL and 7 stays 7.
        ' IIf evaluates both branches, which is harmless here because both are plain values.
        params(5).Value = IIf(_MarkStatutoryDecReceivedRequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatutoryDecReceivedRequestInfo.intReasonID)

        params(6) = New SqlParameter("@bitOutOfTime", SqlDbType.Bit)
        params(6).Value = _MarkStatutoryDecReceivedRequestInfo.bitOutOfTime

        params(7) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' The same zero-to-NULL rule applies to the assigned user, so 0 leaves the assignment
        ' empty in the database.
        params(7).Value = IIf(_MarkStatutoryDecReceivedRequestInfo.intUserAssignedTo = 0, Convert.DBNull, _MarkStatutoryDecReceivedRequestInfo.intUserAssignedTo)

        ' Both amounts go as NVarChar(20) text rather than Money, so the procedure gets the
        ' request's strings unchanged. The parameter cuts any value longer than 20 characters to
        ' that length.
        params(8) = New SqlParameter("@monAmountOwned", SqlDbType.NVarChar, 20)
        params(8).Value = _MarkStatutoryDecReceivedRequestInfo.monAmountOwned

        params(9) = New SqlParameter("@monAmountPaid", SqlDbType.NVarChar, 20)
        params(9).Value = _MarkStatutoryDecReceivedRequestInfo.monAmountPaid

        Try

            ' The scalar the procedure returns becomes ErrorMessage on success. On this path
            ' ErrorMessage carries a status value from the procedure, not an error text.
            Dim nvStatus As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, _
               CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatutoryDecReceived]", params)

            Me._MarkStatutoryDecReceivedResponseInfo.ErrorCode = "000"
            Me._MarkStatutoryDecReceivedResponseInfo.ErrorMessage = nvStatus

        Catch ex As SqlClient.SqlException

            ' The procedure reports business conflicts by raising an error whose whole message is
            ' a code. A message of exactly "002" gives code "002" and the concurrent-change text.
            ' Any longer or different wording falls through to Case Else.
            Select Case ex.Message
                ' "001" means the item was cancelled by someone else between setting up the action
                ' and running it.
                Case "001"
                    Me._MarkStatutoryDecReceivedResponseInfo.ErrorCode = "001"
                    Me._MarkStatutoryDecReceivedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "002"
                    Me._MarkStatutoryDecReceivedResponseInfo.ErrorCode = "002"
                    Me._MarkStatutoryDecReceivedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                ' "100" means the target stage is not in the allowed next-stage list for the
                ' current stage.
                Case "100"
                    Me._MarkStatutoryDecReceivedResponseInfo.ErrorCode = "100"
                    Me._MarkStatutoryDecReceivedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    ' For unrecognised SQL errors the code becomes the server's error number, and
                    ' the server's own message is passed through.
                    Me._MarkStatutoryDecReceivedResponseInfo.ErrorCode = ex.Number
                    Me._MarkStatutoryDecReceivedResponseInfo.ErrorMessage = ex.Message
            End Select

        Catch ex As Exception

            ' A failure outside SQL Server, such as converting the returned scalar to String, gets
            ' the fixed code "111" with the exception's message.
            Me._MarkStatutoryDecReceivedResponseInfo.ErrorCode = "111"
            Me._MarkStatutoryDecReceivedResponseInfo.ErrorMessage = ex.Message

        Finally

            ' This only drops the local reference to the array. It runs on success and on every
            ' caught failure.
            params = Nothing

        End Try


    End Sub
#End Region

    Public Sub saveReportDetails()
        Dim params(4) As SqlClient.SqlParameter
        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "saveReportDetails"

        params(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        params(1).Value = _GenericReportRequestInfo.intAttendantId

        params(2) = New SqlParameter("@intNoOfRecords", SqlDbType.Int)
        params(2).Value = _GenericReportRequestInfo.intNoOfRecords

        params(3) = New SqlParameter("@dtFromDate", SqlDbType.DateTime)
        params(3).Value = _GenericReportRequestInfo.dtFromDate

        params(4) = New SqlParameter("@dtToDate", SqlDbType.DateTime)
        params(4).Value = _GenericReportRequestInfo.dtToDate

        Try
            Dim nvStatus As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, _
               CommandType.StoredProcedure, "[dbo].[GTKT_SP_GenericReportEvents]", params)

            Me._GenericReportResponseInfo.ErrorCode = "000"
            Me._GenericReportResponseInfo.ErrorMessage = nvStatus

        Catch ex As SqlClient.SqlException

            ' This method has no message-code mapping, so every SqlException reports its raw
            ' number and message.
            Me._GenericReportResponseInfo.ErrorCode = ex.Number
            Me._GenericReportResponseInfo.ErrorMessage = ex.Message

        Catch ex As Exception

            Me._GenericReportResponseInfo.ErrorCode = "111"
            Me._GenericReportResponseInfo.ErrorMessage = ex.Message

        Finally

            params = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Sends the note request in _AddNotesRequestInfo to GTKT_SP_AddNotesGeneric and reports
    ''' through _AddNotesResponseInfo. The source type, event description, event type, operation and
    ''' status values let the same procedure record different kinds of event.
    ''' </summary>
    Public Function AddNotes() As Boolean
        Dim params(13) As SqlClient.SqlParameter

        params(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        params(0).Value = _AddNotesRequestInfo.intTicketID

        params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(1).Value = _AddNotesRequestInfo.intAttendantID

        params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' Nothing and "" are both sent as NULL, so the procedure cannot tell an empty note from a
        ' missing one. The other methods in this class pass notes unchanged.
        If String.IsNullOrEmpty(_AddNotesRequestInfo.strNotes) Then
            params(2).Value = DBNull.Value
        Else
            params(2).Value = _AddNotesRequestInfo.strNotes
        End If

        params(3) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' The assigned attendant is passed as-is, so 0 reaches the procedure as 0 rather than
        ' NULL. This differs from the zero-to-NULL rule used for the reason ID below.
        params(3).Value = _AddNotesRequestInfo.intAttendantAssigned

        params(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        params(4).Value = _AddNotesRequestInfo.intStageID

        params(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason of 0 is sent as NULL; any other value is sent unchanged.
        params(5).Value = IIf(_AddNotesRequestInfo.intReasonID = 0, DBNull.Value, _AddNotesRequestInfo.intReasonID)

        params(6) = New SqlParameter("@intSourceType", SqlDbType.Int)
        params(6).Value = _AddNotesRequestInfo.intSourceType

        ' The description column name is limited to 200 characters by the parameter size.
        params(7) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        params(7).Value = _AddNotesRequestInfo.strDescCol

        params(8) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        params(8).Value = _AddNotesRequestInfo.intEventDescID


        params(9) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        params(9).Value = _AddNotesRequestInfo.intEventTypeID

        params(10) = New SqlParameter("@intOperationID", SqlDbType.Int)
        params(10).Value = _AddNotesRequestInfo.intOperationID

        params(11) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        params(11).Value = _AddNotesRequestInfo.strStatus

        params(12) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        ' The locale is fixed to "ar" here instead of being read from the request, as the other
        ' methods do.
        params(12).Value = "ar"

        Dim strStatus As String = ""
        ' The source type description is copied before the call so the "001" message can name the
        ' kind of item. For example, "Ticket" produces "This Ticket has been cancelled by another
        ' user...".
        Dim nvSourceTypeDesc As String = _AddNotesRequestInfo.nvSourceTypeDesc

        Try

            strStatus = SqlHelper.ExecuteScalar(BO_Common.strConnStr, _
                                                                CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddNotesGeneric]", params)

            Me._AddNotesResponseInfo.ErrorCode = "000"
            Me._AddNotesResponseInfo.ErrorMessage = strStatus

        Catch ex As SqlClient.SqlException
            Select Case ex.Message
                Case "001"
                    Me._AddNotesResponseInfo.ErrorCode = "001"
                    ' The description appears twice, once naming the cancelled item and once
                    ' naming its history.
                    Me._AddNotesResponseInfo.ErrorMessage = "This " & nvSourceTypeDesc & " has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the " & nvSourceTypeDesc & " history to determine what action has been taken."
                Case "002"
                    Me._AddNotesResponseInfo.ErrorCode = "002"
                    ' In this method "002" means the operation is not permitted for the ticket's
                    ' current stage, which differs from the meaning of "002" in
                    ' MarkStatutoryDecReceived.
                    Me._AddNotesResponseInfo.ErrorMessage = "The operation you are going to perform is not in the list of permitted operations list for current stage of this ticket . This operation has been stopped. Please contact your administrator quoting this error."
                Case Else
                    Me._AddNotesResponseInfo.ErrorCode = ex.Number
                    Me._AddNotesResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            Me._AddNotesResponseInfo.ErrorCode = "111"
            Me._AddNotesResponseInfo.ErrorMessage = ex.Message
        Finally
            params = Nothing
        End Try
    End Function
#Region "SuspendedPayment"
    ''' <summary>
    ''' Records a suspended payment from _SuspendedPaymentRequestInfo through
    ''' GTKT_SP_SuspendedPayment, using twelve parameters at indexes 0 to 11.
    ''' </summary>
    Public Sub SuspendedPayment()
        Dim params(11) As SqlClient.SqlParameter

        params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = Me._SuspendedPaymentRequestInfo.intAttendantId

        params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        params(1).Value = Me._SuspendedPaymentRequestInfo.intTicketID

        params(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' An assigned user of 0 becomes NULL, as in MarkStatutoryDecReceived.
        params(2).Value = IIf(_SuspendedPaymentRequestInfo.intUserAssignedTo = 0, Convert.DBNull, _SuspendedPaymentRequestInfo.intUserAssignedTo)

        params(3) = New SqlParameter("@intStageID", SqlDbType.Int)
        params(3).Value = Me._SuspendedPaymentRequestInfo.intStageID

        params(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(4).Value = Me._SuspendedPaymentRequestInfo.dtEventDateTime

        params(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(5).Value = Me._SuspendedPaymentRequestInfo.strNotes

        params(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
        params(6).Value = IIf(_SuspendedPaymentRequestInfo.intReasonID = 0, Convert.DBNull, _SuspendedPaymentRequestInfo.intReasonID)

        params(7) = New SqlParameter("@intSuspenseID", SqlDbType.Int)
        ' A suspense ID of 0 is sent as NULL, so the call can be made without an existing suspense
        ' record.
        params(7).Value = IIf(_SuspendedPaymentRequestInfo.intSuspenseID = 0, Convert.DBNull, _SuspendedPaymentRequestInfo.intSuspenseID)

        ' The owed and paid-to-date amounts go as display strings of up to 20 characters. Only the
        ' entered amount below is typed as Money.
        params(8) = New SqlParameter("@mon_AmountOwed_Display", SqlDbType.NVarChar, 20)
        params(8).Value = Me._SuspendedPaymentRequestInfo.monAmountOwedDisplay

        params(9) = New SqlParameter("@mon_AmountPaidToDate_Display", SqlDbType.NVarChar, 20)
        params(9).Value = Me._SuspendedPaymentRequestInfo.monAmountPaidToDateDisplay

        params(10) = New SqlParameter("@mon_AmountEntered", SqlDbType.Money)
        params(10).Value = Me._SuspendedPaymentRequestInfo.mon_AmountEntered


        params(11) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
        ' The locale comes from the request here, unlike AddNotes, which fixes it.
        params(11).Value = Me._SuspendedPaymentRequestInfo.nvLocaleId

        Try

            Dim nvStatus As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, _
               CommandType.StoredProcedure, "[dbo].[GTKT_SP_SuspendedPayment]", params)

            Me.SuspendedPaymentResponseInfo.ErrorCode = "000"
            Me.SuspendedPaymentResponseInfo.ErrorMessage = nvStatus

        Catch ex As SqlClient.SqlException

            Select Case ex.Message
                ' For this method the codes map to short identifiers such as
                ' "WSActionMovedToAnotherState" rather than sentences, so the caller must turn
                ' them into text.
                Case "001"
                    _SuspendedPaymentResponseInfo.ErrorCode = "001"
                    Me.SuspendedPaymentResponseInfo.ErrorMessage = "WSActionMovedToAnotherState"
                Case "100"
                    Me.SuspendedPaymentResponseInfo.ErrorCode = "100"
                    Me.SuspendedPaymentResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                Case Else
                    Me.SuspendedPaymentResponseInfo.ErrorCode = ex.Number
                    Me.SuspendedPaymentResponseInfo.ErrorMessage = ex.Message
            End Select

        Catch ex As Exception

            ' Non-SQL failures are recorded as "111" on the same response object.
            Me._SuspendedPaymentResponseInfo.ErrorCode = "111"
            Me._SuspendedPaymentResponseInfo.ErrorMessage = ex.Message

        Finally

            params = Nothing

        End Try
    End Sub
#End Region
#Region "RefundPayment"
    ''' <summary>
    ''' Refunds a payment from _RefundPaymentRequestInfo through GTKT_SP_RefundPayment and writes
    ''' the result to _RefundPaymentResponseInfo.
    ''' </summary>
    Public Sub RefundPayment()
        Dim params(9) As SqlClient.SqlParameter
        ' The ticket ID is sent under the name @intObjectId, so renaming either side breaks the
        ' binding.
        params(0) = New SqlParameter("@intObjectId", SqlDbType.Int)
        params(0).Value = _RefundPaymentRequestInfo.intTicketID

        params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(1).Value = _RefundPaymentRequestInfo.intAttendantID

        params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(2).Value = _RefundPaymentRequestInfo.strNotes

        params(3) = New SqlParameter("@intStageID", SqlDbType.Int)
        params(3).Value = _RefundPaymentRequestInfo.intStageId

        params(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(4).Value = _RefundPaymentRequestInfo.dtEventDateTime

        params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        params(5).Value = IIf(_RefundPaymentRequestInfo.intReasonId = 0, Convert.DBNull, _RefundPaymentRequestInfo.intReasonId)

        ' The refund amount is sent as Money. The Bit flag chooses whether the refund goes to the
        ' suspense account, and code "110" below reports a failure of that suspense refund.
        params(6) = New SqlParameter("@monAmount", SqlDbType.Money)
        params(6).Value = _RefundPaymentRequestInfo.monAmount

        params(7) = New SqlParameter("@boolIsRefundToSuspense", SqlDbType.Bit)
        params(7).Value = _RefundPaymentRequestInfo.boolIsRefundToSuspense

        ' The payment reference is limited to 100 characters by the parameter size.
        params(8) = New SqlParameter("@nv_PaymentReference", SqlDbType.NVarChar, 100)
        params(8).Value = _RefundPaymentRequestInfo.nvPaymentReference

        params(9) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        params(9).Value = _RefundPaymentRequestInfo.nvLocaleID


        Try

            Dim strStatus As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, _
                                    CommandType.StoredProcedure, "[dbo].[GTKT_SP_RefundPayment]", params)

            Me._RefundPaymentResponseInfo.ErrorCode = "000"
            Me._RefundPaymentResponseInfo.ErrorMessage = strStatus

        Catch ex As SqlClient.SqlException

            Select Case ex.Message
                ' In this method "001" carries the "moved into another state" text, which
                ' MarkStatutoryDecReceived uses for "002".
                Case "001"
                    Me._RefundPaymentResponseInfo.ErrorCode = "001"
                    Me._RefundPaymentResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                Case "100"
                    Me._RefundPaymentResponseInfo.ErrorCode = "100"
                    Me._RefundPaymentResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                ' "110" is handled only in this method.
                Case "110"
                    Me._RefundPaymentResponseInfo.ErrorCode = "110"
                    Me._RefundPaymentResponseInfo.ErrorMessage = "The operation Refund Payment respect to Suspense Account has been failed."
                Case Else
                    Me._RefundPaymentResponseInfo.ErrorCode = ex.Number
                    Me._RefundPaymentResponseInfo.ErrorMessage = ex.Message
            End Select

        Catch ex As Exception

            Me._RefundPaymentResponseInfo.ErrorCode = "111"
            Me._RefundPaymentResponseInfo.ErrorMessage = ex.Message

        Finally

            params = Nothing

        End Try
    End Sub
#End Region
#Region "ReturnFromStatDecRejected"
    ''' <summary>
    ''' Sends seven values from _ReturnFromStatDecRejectedRequestInfo to
    ''' GTKT_SP_ReturnFromStatDecRejected and reports through
    ''' _ReturnFromStatDecRejectedResponseInfo.
    ''' </summary>
    Public Sub ReturnFromStatDecRejected()
        Dim params(6) As SqlClient.SqlParameter

        params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = Me._ReturnFromStatDecRejectedRequestInfo.intAttendantId

        params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        params(1).Value = Me._ReturnFromStatDecRejectedRequestInfo.intTicketID

        params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        params(2).Value = Me._ReturnFromStatDecRejectedRequestInfo.intStageID

        params(3) = New SqlParameter("@intnewStageID", SqlDbType.Int)
        ' A new stage ID of 0 means no target stage was given and is sent as NULL. Any other value
        ' is passed unchanged.
        params(3).Value = IIf(_ReturnFromStatDecRejectedRequestInfo.intnewStageID = 0, DBNull.Value, _ReturnFromStatDecRejectedRequestInfo.intnewStageID)

        params(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(4).Value = Me._ReturnFromStatDecRejectedRequestInfo.dtEventDateTime

        params(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(5).Value = Me._ReturnFromStatDecRejectedRequestInfo.strNotes

        params(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
        params(6).Value = IIf(_ReturnFromStatDecRejectedRequestInfo.intReasonID = 0, DBNull.Value, _ReturnFromStatDecRejectedRequestInfo.intReasonID)

        Try

            Dim nvStatus As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, _
               CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReturnFromStatDecRejected]", params)

            Me._ReturnFromStatDecRejectedResponseInfo.ErrorCode = "000"
            Me._ReturnFromStatDecRejectedResponseInfo.ErrorMessage = nvStatus

        Catch ex As SqlClient.SqlException

            Select Case ex.Message
                Case "001"
                    Me._ReturnFromStatDecRejectedResponseInfo.ErrorCode = "001"
                    Me._ReturnFromStatDecRejectedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."

                ' "001" and "002" produce the same text, but the codes stay separate so callers
                ' can still tell them apart.
                Case "002"
                    Me._ReturnFromStatDecRejectedResponseInfo.ErrorCode = "002"
                    Me._ReturnFromStatDecRejectedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."

                Case "100"
                    Me._ReturnFromStatDecRejectedResponseInfo.ErrorCode = "100"
                    Me._ReturnFromStatDecRejectedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    ' Any other SQL error passes its number and message straight through.
                    Me._ReturnFromStatDecRejectedResponseInfo.ErrorCode = ex.Number
                    Me._ReturnFromStatDecRejectedResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception

            Me._ReturnFromStatDecRejectedResponseInfo.ErrorCode = "111"
            Me._ReturnFromStatDecRejectedResponseInfo.ErrorMessage = ex.Message

        Finally

            params = Nothing

        End Try
    End Sub

#End Region

#End Region
End Class
End Namespace
