' Each public method runs one ticket state change as a stored procedure and reports the outcome in
' a response object rather than by throwing. The caller first fills the matching request-info
' field, then calls the method, then reads ErrorCode and ErrorMessage from the matching
' response-info field. Each method copies the request values into an array of SqlParameter and
' runs it through SqlHelper.ExecuteScalar with the shared BO_Common.strConnStr. The catch blocks
' turn the short codes raised by the procedure into fixed codes and user-facing text, and mark any
' other failure as either a SQL error number or "111".
Imports torriZa.DAL
Imports System.Data.SqlClient
Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

#Region "Private Variables"
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Sends the notice-of-rejection-ready action to GTKT_SP_MarkNoticeOfRejectionReady using
    ''' _MarkNoticeOfRejectionReadyRequestInfo, and writes the result into
    ''' _MarkNoticeOfRejectionReadyResponseInfo. Only the database call is inside the Try. If
    ''' building the parameters fails, for example because the request object is Nothing, the
    ''' exception reaches the caller and the response is not set.
    ''' </summary>
    Public Sub MarkNoticeOfRejectionReady()
        ' VB array bounds are inclusive, so param(5) has six slots, 0 to 5, one for each parameter
        ' below.
        Dim param(5) As SqlParameter
        param(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        param(0).Value = _MarkNoticeOfRejectionReadyRequestInfo.intTicketID
        param(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        param(1).Value = _MarkNoticeOfRejectionReadyRequestInfo.intAttendantID
        param(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        param(2).Value = _MarkNoticeOfRejectionReadyRequestInfo.strNotes
        param(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 means "no reason" and is sent as SQL NULL. For example, intReasonId = 0
        ' sends DBNull, while intReasonId = 4 sends 4. IIf evaluates both branches, which is
        ' harmless here because both are plain reads.
        param(3).Value = IIf(_MarkNoticeOfRejectionReadyRequestInfo.intReasonId = 0, Convert.DBNull, _MarkNoticeOfRejectionReadyRequestInfo.intReasonId)
        param(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        param(4).Value = _MarkNoticeOfRejectionReadyRequestInfo.dtEventDateTime
        param(5) = New SqlParameter("@intStageID", SqlDbType.Int)
        param(5).Value = _MarkNoticeOfRejectionReadyRequestInfo.intStageID
        Try
            ' On success the procedure's single scalar result becomes the message, and "000" marks
            ' success.
            Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkNoticeOfRejectionReady]", param)
            _MarkNoticeOfRejectionReadyResponseInfo.ErrorCode = "000"
            _MarkNoticeOfRejectionReadyResponseInfo.ErrorMessage = strResult

        Catch ex As SqlClient.SqlException
            ' The procedure signals business-rule failures by raising an error whose whole message
            ' text is a bare code. An exact string match therefore decides the branch, and a
            ' message with any other text falls through to the generic SQL branch.
            Dim sql As String = ex.Message
            ' "001" means another user cancelled the ticket during the session, so the action is
            ' stopped.
            If sql = "001" Then
                _MarkNoticeOfRejectionReadyResponseInfo.ErrorCode = "001"
                _MarkNoticeOfRejectionReadyResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "002" Then
                _MarkNoticeOfRejectionReadyResponseInfo.ErrorCode = "002"
                _MarkNoticeOfRejectionReadyResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "100" Then
                _MarkNoticeOfRejectionReadyResponseInfo.ErrorCode = "100"
                _MarkNoticeOfRejectionReadyResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Any other SQL error keeps its server error number as the code and its raw
                ' message, so callers can tell it apart from the mapped codes.
                _MarkNoticeOfRejectionReadyResponseInfo.ErrorCode = ex.Number
                _MarkNoticeOfRejectionReadyResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Any other exception raised by the call or by converting its result, such as casting
            ' a DBNull result to String, is reported as "111" with the exception text.
            _MarkNoticeOfRejectionReadyResponseInfo.ErrorCode = "111"
            _MarkNoticeOfRejectionReadyResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Runs on every path. Clearing the local reference does not affect the response fields
            ' that have already been written.
            param = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as MarkNoticeOfRejectionReady, but it calls GTKT_SP_MarkAppealAcceptanceReady with
    ''' the appeal-acceptance request and response fields, and it adds a letter flag as a seventh
    ''' parameter.
    ''' </summary>
    Public Sub MarkAppealAcceptanceReady()
        ' param(6) gives seven slots, 0 to 6, because this procedure also takes @bitLetter.
        Dim param(6) As SqlParameter
        param(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        param(0).Value = _MarkAppealAcceptanceReadyRequestInfo.intTicketID
        param(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        param(1).Value = _MarkAppealAcceptanceReadyRequestInfo.intAttendantID
        param(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        param(2).Value = _MarkAppealAcceptanceReadyRequestInfo.strNotes
        param(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Reason ID 0 goes to the database as NULL. Any other value is sent unchanged.
        param(3).Value = IIf(_MarkAppealAcceptanceReadyRequestInfo.intReasonId = 0, Convert.DBNull, _MarkAppealAcceptanceReadyRequestInfo.intReasonId)
        param(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        param(4).Value = _MarkAppealAcceptanceReadyRequestInfo.dtEventDateTime
        param(5) = New SqlParameter("@intStageID", SqlDbType.Int)
        param(5).Value = _MarkAppealAcceptanceReadyRequestInfo.intStageID
        param(6) = New SqlParameter("@bitLetter", SqlDbType.Bit)
        ' The letter flag is read through the MarkAppealAcceptanceReadyRequestInfo property, while
        ' the other lines here use the underscore field. It is sent as a SQL bit.
        param(6).Value = Me.MarkAppealAcceptanceReadyRequestInfo.bitLetter
        Try
            ' "000" plus the procedure's scalar text is the success result for this action.
            Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkAppealAcceptanceReady]", param)
            _MarkAppealAcceptanceReadyResponseInfo.ErrorCode = "000"
            _MarkAppealAcceptanceReadyResponseInfo.ErrorMessage = strResult
        Catch ex As SqlClient.SqlException
            ' Codes "001", "002" and "100" have the same meanings and texts as in
            ' MarkNoticeOfRejectionReady.
            Dim sql As String = ex.Message
            If sql = "001" Then
                _MarkAppealAcceptanceReadyResponseInfo.ErrorCode = "001"
                _MarkAppealAcceptanceReadyResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "002" Then
                _MarkAppealAcceptanceReadyResponseInfo.ErrorCode = "002"
                _MarkAppealAcceptanceReadyResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "100" Then
                _MarkAppealAcceptanceReadyResponseInfo.ErrorCode = "100"
                _MarkAppealAcceptanceReadyResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Unmapped SQL errors pass through as the server error number and message.
                _MarkAppealAcceptanceReadyResponseInfo.ErrorCode = ex.Number
                _MarkAppealAcceptanceReadyResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Non-SQL failures are reported as "111".
            _MarkAppealAcceptanceReadyResponseInfo.ErrorCode = "111"
            _MarkAppealAcceptanceReadyResponseInfo.ErrorMessage = ex.Message
        Finally
            param = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs the appeal-rejection action through GTKT_SP_MarkAppealRejectionReady. It uses the same
    ''' seven parameters as MarkAppealAcceptanceReady, and all values come from
    ''' _MarkAppealRejectionReadyRequestInfo, including bitLetter.
    ''' </summary>
    Public Sub MarkAppealRejectionReady()
        Dim param(6) As SqlParameter
        param(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        param(0).Value = _MarkAppealRejectionReadyRequestInfo.intTicketID
        param(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        param(1).Value = _MarkAppealRejectionReadyRequestInfo.intAttendantID
        param(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        param(2).Value = _MarkAppealRejectionReadyRequestInfo.strNotes
        param(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' As elsewhere, a reason ID of 0 is sent as NULL so the procedure records no reason.
        param(3).Value = IIf(_MarkAppealRejectionReadyRequestInfo.intReasonId = 0, Convert.DBNull, _MarkAppealRejectionReadyRequestInfo.intReasonId)
        param(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        param(4).Value = _MarkAppealRejectionReadyRequestInfo.dtEventDateTime
        param(5) = New SqlParameter("@intStageID", SqlDbType.Int)
        param(5).Value = _MarkAppealRejectionReadyRequestInfo.intStageID
        param(6) = New SqlParameter("@bitLetter", SqlDbType.Bit)
        param(6).Value = _MarkAppealRejectionReadyRequestInfo.bitLetter
        Try
            ' A successful call stores the scalar result as the message under code "000".
            Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkAppealRejectionReady]", param)
            _MarkAppealRejectionReadyResponseInfo.ErrorCode = "000"
            _MarkAppealRejectionReadyResponseInfo.ErrorMessage = strResult
        Catch ex As SqlClient.SqlException
            ' The same exact-match mapping on the bare codes "001", "002" and "100" applies here.
            Dim sql As String = ex.Message
            If sql = "001" Then
                _MarkAppealRejectionReadyResponseInfo.ErrorCode = "001"
                _MarkAppealRejectionReadyResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "002" Then
                _MarkAppealRejectionReadyResponseInfo.ErrorCode = "002"
                _MarkAppealRejectionReadyResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "100" Then
                _MarkAppealRejectionReadyResponseInfo.ErrorCode = "100"
                _MarkAppealRejectionReadyResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' An unrecognised SQL error keeps its number and text.
                _MarkAppealRejectionReadyResponseInfo.ErrorCode = ex.Number
                _MarkAppealRejectionReadyResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Any non-SQL exception becomes code "111".
            _MarkAppealRejectionReadyResponseInfo.ErrorCode = "111"
            _MarkAppealRejectionReadyResponseInfo.ErrorMessage = ex.Message
        Finally
            param = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reissues the PCN through GTKT_SP_ReIssuePCN with the six common parameters. Its error codes
    ''' do not mean the same as in the other methods, so callers must not read them with the shared
    ''' meanings.
    ''' </summary>
    Public Sub ReIssuePCN()
        Dim param(5) As SqlParameter
        param(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        param(0).Value = _ReIssuePCNRequestInfo.intTicketID
        param(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        param(1).Value = _ReIssuePCNRequestInfo.intAttendantID
        param(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        param(2).Value = _ReIssuePCNRequestInfo.strNotes
        param(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL. Any other value is sent unchanged.
        param(3).Value = IIf(_ReIssuePCNRequestInfo.intReasonId = 0, Convert.DBNull, _ReIssuePCNRequestInfo.intReasonId)
        param(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        param(4).Value = _ReIssuePCNRequestInfo.dtEventDateTime
        param(5) = New SqlParameter("@intStageID", SqlDbType.Int)
        param(5).Value = _ReIssuePCNRequestInfo.intStageID
        Try
            ' "000" and the scalar text report success.
            Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReIssuePCN]", param)
            _ReIssuePCNResponseInfo.ErrorCode = "000"
            _ReIssuePCNResponseInfo.ErrorMessage = strResult

        Catch ex As SqlClient.SqlException
            Dim sql As String = ex.Message
            ' Here "001" is the moved-state message that the other methods use for "002"; it is
            ' not the cancellation message.
            If sql = "001" Then
                _ReIssuePCNResponseInfo.ErrorCode = "001"
                _ReIssuePCNResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "002" Then
                _ReIssuePCNResponseInfo.ErrorCode = "002"
                _ReIssuePCNResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as it has been marked as 'paid'. If the PVT was not paid at the start of this session, another user may have marked it as paid while you have been setting up the page. Please check the events of the PVT to check what has occurred, and contact the user and your administrator to agree corrective action, if required."
            ElseIf sql = "003" Then
                _ReIssuePCNResponseInfo.ErrorCode = "003"
                _ReIssuePCNResponseInfo.ErrorMessage = "This action is not permitted on this PVT as payments exist for this PVT, and their cumulative balance (of refunds and payments) is not zero. You may wish to refund the PVT further to correct this, or contact your System Administrator."
            ElseIf sql = "100" Then
                _ReIssuePCNResponseInfo.ErrorCode = "100"
                _ReIssuePCNResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Other SQL errors pass through with their number and message.
                _ReIssuePCNResponseInfo.ErrorCode = ex.Number
                _ReIssuePCNResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Non-SQL failures become "111".
            _ReIssuePCNResponseInfo.ErrorCode = "111"
            _ReIssuePCNResponseInfo.ErrorMessage = ex.Message
        Finally
            param = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes the ticket off by calling GTKT_SP_MarkBadDebt with the request in
    ''' _WriteOffReqeustInfo, and stores the outcome in _WriteOffResponseInfo. The parameters are
    ''' declared in a different order from the methods above, starting with the attendant. Because
    ''' they are bound by name, the order does not decide which value reaches which procedure
    ''' parameter.
    ''' </summary>
    Public Sub WriteOff()
        Dim param(10) As SqlParameter
        param(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        param(0).Value = _WriteOffReqeustInfo.intAttendantId
        param(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        param(1).Value = _WriteOffReqeustInfo.intTicketID
        param(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        param(2).Value = _WriteOffReqeustInfo.intStageID
        param(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        param(3).Value = _WriteOffReqeustInfo.dtEventDateTime
        param(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        param(4).Value = _WriteOffReqeustInfo.strNotes
        param(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        param(5).Value = IIf(_WriteOffReqeustInfo.intReasonID = 0, Convert.DBNull, _WriteOffReqeustInfo.intReasonID)
        param(6) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' The assigned user follows the same zero-means-none rule as the reason. A value of 0
        ' sends NULL, so no user is passed.
        param(6).Value = IIf(_WriteOffReqeustInfo.intUserAssignedTo = 0, Convert.DBNull, _WriteOffReqeustInfo.intUserAssignedTo)
        ' The owed amount is sent as text of up to 20 characters, not as a money type. Any parsing
        ' of the value happens in the procedure.
        param(7) = New SqlParameter("@monAmountOwned", SqlDbType.NVarChar, 20)
        param(7).Value = _WriteOffReqeustInfo.monAmountOwned
        ' The paid amount is sent the same way: as NVarChar of up to 20 characters.
        param(8) = New SqlParameter("@monAmountPaid", SqlDbType.NVarChar, 20)
        param(8).Value = _WriteOffReqeustInfo.monAmountPaid
        ' The locale identifier is sent as text of up to 10 characters, alongside the amounts.
        param(9) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        param(9).Value = _WriteOffReqeustInfo.nvLocaleID
        Try
            ' On success the procedure's scalar result becomes the message, with code "000".
            Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkBadDebt]", param)
            _WriteOffResponseInfo.ErrorCode = "000"
            _WriteOffResponseInfo.ErrorMessage = strResult

        Catch ex As SqlClient.SqlException
            ' The bare codes are matched as in the other methods, but the messages set below are
            ' short tokens rather than the full sentences the other methods use.
            Dim sql As String = ex.Message
            If sql = "001" Then
                _WriteOffResponseInfo.ErrorCode = "001"
                ' "001" maps to the token "PCNCancelled".
                _WriteOffResponseInfo.ErrorMessage = "PCNCancelled"
            ElseIf sql = "002" Then
                _WriteOffResponseInfo.ErrorCode = "002"
                ' "002" maps to the token "WSFinishStateMovedState".
                _WriteOffResponseInfo.ErrorMessage = "WSFinishStateMovedState"
            ElseIf sql = "100" Then
                _WriteOffResponseInfo.ErrorCode = "100"
                ' "100" maps to the token "WSPCNMovedToAnotherStage".
                _WriteOffResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
            Else
                ' Unmapped SQL errors keep their server number and message.
                _WriteOffResponseInfo.ErrorCode = ex.Number
                _WriteOffResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Non-SQL failures are reported as "111".
            _WriteOffResponseInfo.ErrorCode = "111"
            _WriteOffResponseInfo.ErrorMessage = ex.Message
        Finally
            param = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reverses a write-off by calling GTKT_SP_ReturnFromBadDebt. It sends the same values as
    ''' WriteOff except the locale, and adds the next stage date and an expiry flag, for eleven
    ''' parameters in slots 0 to 10.
    ''' </summary>
    Public Sub ReturnFromWriteOff()
        Dim param(10) As SqlParameter
        param(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        param(0).Value = _ReturnFromWriteOffRequestInfo.intAttendantId
        param(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        param(1).Value = _ReturnFromWriteOffRequestInfo.intTicketID
        param(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        param(2).Value = _ReturnFromWriteOffRequestInfo.intStageID
        param(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        param(3).Value = _ReturnFromWriteOffRequestInfo.dtEventDateTime
        param(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        param(4).Value = _ReturnFromWriteOffRequestInfo.strNotes
        param(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL.
        param(5).Value = IIf(_ReturnFromWriteOffRequestInfo.intReasonID = 0, Convert.DBNull, _ReturnFromWriteOffRequestInfo.intReasonID)
        param(6) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' An assigned user of 0 is sent as NULL.
        param(6).Value = IIf(_ReturnFromWriteOffRequestInfo.intUserAssignedTo = 0, Convert.DBNull, _ReturnFromWriteOffRequestInfo.intUserAssignedTo)
        ' Both amounts travel as NVarChar text of up to 20 characters, as in WriteOff.
        param(7) = New SqlParameter("@monAmountOwned", SqlDbType.NVarChar, 20)
        param(7).Value = _ReturnFromWriteOffRequestInfo.monAmountOwned
        param(8) = New SqlParameter("@monAmountPaid", SqlDbType.NVarChar, 20)
        param(8).Value = _ReturnFromWriteOffRequestInfo.monAmountPaid
        ' The next stage date is sent as a DateTime. The procedure checks it against the date
        ' originally recorded on the ticket, as the "003" message shows.
        param(9) = New SqlParameter("@dtNextStageDate", SqlDbType.DateTime)
        param(9).Value = _ReturnFromWriteOffRequestInfo.dtNextStageDate
        ' The expiry flag is sent as a SQL bit.
        param(10) = New SqlParameter("@bitNextstateExpiry", SqlDbType.Bit)
        param(10).Value = _ReturnFromWriteOffRequestInfo.bitNextstateExpiry
        Try
            ' "000" and the scalar text report success.
            Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReturnFromBadDebt]", param)
            _ReturnFromWriteOffResponseInfo.ErrorCode = "000"
            _ReturnFromWriteOffResponseInfo.ErrorMessage = strResult

        Catch ex As SqlClient.SqlException
            Dim sql As String = ex.Message
            ' "001", "002" and "100" carry the shared meanings and texts.
            If sql = "001" Then
                _ReturnFromWriteOffResponseInfo.ErrorCode = "001"
                _ReturnFromWriteOffResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "002" Then
                _ReturnFromWriteOffResponseInfo.ErrorCode = "002"
                _ReturnFromWriteOffResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            ElseIf sql = "003" Then
                _ReturnFromWriteOffResponseInfo.ErrorCode = "003"
                _ReturnFromWriteOffResponseInfo.ErrorMessage = "It is not permitted to move the next stage expiry date to a date before the one entered originally in the PVT."
            ElseIf sql = "100" Then
                _ReturnFromWriteOffResponseInfo.ErrorCode = "100"
                _ReturnFromWriteOffResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Other SQL errors keep their server number and message.
                _ReturnFromWriteOffResponseInfo.ErrorCode = ex.Number
                _ReturnFromWriteOffResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Any non-SQL exception becomes code "111" with its message.
            _ReturnFromWriteOffResponseInfo.ErrorCode = "111"
            _ReturnFromWriteOffResponseInfo.ErrorMessage = ex.Message
        Finally
            param = Nothing
        End Try
    End Sub
#End Region

End Class
End Namespace
