' Records ticket workflow events in the database by running one stored procedure per event type
' and turning its outcome into a status code and message. Each public method reads its inputs from
' a matching _…RequestInfo field, builds named SqlParameters, runs the procedure through
' SqlHelper.ExecuteScalar on BO_Common.strConnStr, and writes ErrorCode and ErrorMessage into a
' matching _…ResponseInfo field. Nothing is returned, so callers must fill the request field first
' and read the response field afterwards. Failures from the procedure call are caught and reported
' as codes. Exceptions raised while building parameters, before the Try block, still propagate to
' the caller.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Imports torriZa.DAL

Namespace BO

    Partial Public Class BO_TicketTMA2004
        Implements IDisposable

        ''' <summary>
        ''' Runs GTKT_SP_MarkNoticeOfAcceptanceReadyTMA2004 with the ticket, attendant, notes,
        ''' reason, event time and target stage. The result is only visible through
        ''' _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo: "000" plus the procedure's scalar on
        ''' success, or one of the codes set in the Catch blocks.
        ''' </summary>
        Public Sub MarkNoticeOfAcceptanceReadyTMA2004()

            ' New SqlParameter(5) declares upper bound 5, giving six slots, 0 to 5. Every slot is
            ' filled below, so adding a parameter means raising this bound as well. This method
            ' puts the parameters in a different order from some of its siblings, so the names,
            ' not the positions, must match the procedure.
            Dim params As SqlParameter() = New SqlParameter(5) {}
            params(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
            params(0).Value = _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo.intTicketID

            params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            params(1).Value = _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo.intAttendantID

            params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            params(2).Value = _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo.strNotes

            params(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' A reason ID of 0 is treated as "no reason" and sent as SQL NULL. For example, 0
            ' gives DBNull and 12 gives 12. IIf evaluates both branches before choosing, which is
            ' harmless here because both are plain values.
            params(3).Value = IIf(_MarkNoticeOfAcceptanceReadyTMA2004RequestInfo.intReasonId = 0, Convert.DBNull, _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo.intReasonId)

            params(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            params(4).Value = _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo.dtEventDateTime

            params(5) = New SqlParameter("@intStageID", SqlDbType.Int)
            params(5).Value = _MarkNoticeOfAcceptanceReadyTMA2004RequestInfo.intStageID

            ' Only the database call is inside the Try. A Nothing request-info field would fail
            ' above with NullReferenceException and reach the caller uncaught.
            Try

                ' The first column of the first row returned by the procedure is converted to
                ' String. On success that text becomes ErrorMessage, so ErrorMessage carries data
                ' rather than an error in the "000" case.
                Dim strReturnedProcessVehicleTicketID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkNoticeOfAcceptanceReadyTMA2004]", params)
                _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "000"
                _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = strReturnedProcessVehicleTicketID
            Catch ex As SqlException
                ' Codes are recognised by an exact match on the whole exception text. The
                ' procedure must raise an error whose message is exactly "001", "002" or "100".
                ' Any other text, even with extra spaces, falls to Case Else.
                Select Case ex.Message
                    Case Is = "001"
                        _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "001"
                        _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case Is = "002"
                        _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "002"
                        _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                    Case Is = "100"
                        _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "100"
                        _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Else
                        ' Unrecognised SQL errors pass through unchanged: the numeric
                        ' SqlException.Number, for example 547, becomes ErrorCode and the server
                        ' text becomes ErrorMessage. Callers therefore cannot assume the code is
                        ' three digits.
                        _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorCode = ex.Number
                        _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch generalException As Exception
                ' "111" marks any failure that is not a SqlException, such as a connection-string
                ' problem or a failed conversion of the scalar result. The exception text is kept
                ' so the caller can see the cause.
                _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "111"
                _MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = generalException.Message
            Finally
                ' Only clears the local array reference. The SqlParameter objects themselves are
                ' not disposed or detached here.
                params = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Runs GTKT_SP_MarkStatDecOOTAcceptedTMA2004 from
        ''' _MarkStatDecOOTAcceptedTMA2004RequestInfo and reports into
        ''' _MarkStatDecOOTAcceptedTMA2004ResponseInfo. The parameter set matches the notice
        ''' methods, but the order starts with the attendant. The Case labels list "100" before
        ''' "002", which does not change the result because each label matches a different message.
        ''' </summary>
        Public Sub MarkStatDecOOTAcceptedTMA2004()

            Dim params As SqlParameter() = New SqlParameter(5) {}
            params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            params(0).Value = _MarkStatDecOOTAcceptedTMA2004RequestInfo.intAttendantId

            params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            params(1).Value = _MarkStatDecOOTAcceptedTMA2004RequestInfo.intTicketID

            params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            params(2).Value = _MarkStatDecOOTAcceptedTMA2004RequestInfo.intStageID

            params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            params(3).Value = _MarkStatDecOOTAcceptedTMA2004RequestInfo.dtEventDateTime

            params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            params(4).Value = _MarkStatDecOOTAcceptedTMA2004RequestInfo.strNotes

            params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' Same rule as the other methods: reason 0 means none, so NULL is sent.
            params(5).Value = IIf(_MarkStatDecOOTAcceptedTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatDecOOTAcceptedTMA2004RequestInfo.intReasonID)

            Try

                ' Same flow as the acceptance-notice method. ErrorCode "000" is only set when
                ' ExecuteScalar and the string conversion both succeed. A failure in either leaves
                ' the response fields to the Catch blocks.
                Dim strReturnedProcessVehicleTicketID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatDecOOTAcceptedTMA2004]", params)
                _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorCode = "000"
                _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorMessage = strReturnedProcessVehicleTicketID
            Catch ex As SqlException
                ' "001" reports that another user cancelled the ticket. "002" reports a state
                ' change by another user. "100" reports that the target stage is not an allowed
                ' next stage. These meanings come only from the fixed messages assigned below.
                Select Case ex.Message
                    Case Is = "001"
                        _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorCode = "001"
                        _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case Is = "100"
                        _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorCode = "100"
                        _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Is = "002"
                        _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorCode = "002"
                        _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                    Case Else
                        _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorCode = ex.Number
                        _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch generalException As Exception
                ' Non-SQL failures are reported under the shared "111" code, just as in the other
                ' methods.
                _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorCode = "111"
                _MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorMessage = generalException.Message
            Finally
                params = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Runs GTKT_SP_MarkInAppealTMA2004 with the same six inputs as the statutory-declaration
        ''' methods. The request is read from _MarkInAppealTMA2004RequestInfo and the outcome goes
        ''' to _MarkInAppealTMA2004ResponseInfo.
        ''' </summary>
        Public Sub MarkInAppealTMA2004()

            Dim params As SqlParameter() = New SqlParameter(5) {}
            params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            params(0).Value = _MarkInAppealTMA2004RequestInfo.intAttendantId

            params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            params(1).Value = _MarkInAppealTMA2004RequestInfo.intTicketID

            params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            params(2).Value = _MarkInAppealTMA2004RequestInfo.intStageID

            params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            params(3).Value = _MarkInAppealTMA2004RequestInfo.dtEventDateTime

            params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            params(4).Value = _MarkInAppealTMA2004RequestInfo.strNotes

            params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' intReasonID of 0 is converted to DBNull, so the procedure sees NULL rather than a
            ' reason ID of zero.
            params(5).Value = IIf(_MarkInAppealTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkInAppealTMA2004RequestInfo.intReasonID)

            Try

                ' Success is decided only by the absence of an exception. Whatever scalar the
                ' procedure returns, possibly empty text, is stored as the message alongside
                ' "000".
                Dim strReturnedProcessVehicleTicketID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkInAppealTMA2004]", params)
                _MarkInAppealTMA2004ResponseInfo.ErrorCode = "000"
                _MarkInAppealTMA2004ResponseInfo.ErrorMessage = strReturnedProcessVehicleTicketID
            Catch ex As SqlException
                Select Case ex.Message
                    Case Is = "001"
                        _MarkInAppealTMA2004ResponseInfo.ErrorCode = "001"
                        _MarkInAppealTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case Is = "100"
                        _MarkInAppealTMA2004ResponseInfo.ErrorCode = "100"
                        _MarkInAppealTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Is = "002"
                        _MarkInAppealTMA2004ResponseInfo.ErrorCode = "002"
                        _MarkInAppealTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                    Case Else
                        ' The SQL error number is stored as the code for any message other than
                        ' the three known ones.
                        _MarkInAppealTMA2004ResponseInfo.ErrorCode = ex.Number
                        _MarkInAppealTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch generalException As Exception
                _MarkInAppealTMA2004ResponseInfo.ErrorCode = "111"
                _MarkInAppealTMA2004ResponseInfo.ErrorMessage = generalException.Message
            Finally
                ' Runs on every path, success or failure, and affects only the local variable.
                params = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Runs GTKT_SP_MarkNoticeOfRejectionReadyTMA2004 with the same parameters in the same
        ''' order as the acceptance-notice method. It reads
        ''' _MarkNoticeOfRejectionReadyTMA2004RequestInfo and writes
        ''' _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.
        ''' </summary>
        Public Sub MarkNoticeOfRejectionReadyTMA2004()

            Dim params As SqlParameter() = New SqlParameter(5) {}
            params(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
            params(0).Value = _MarkNoticeOfRejectionReadyTMA2004RequestInfo.intTicketID

            params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            params(1).Value = _MarkNoticeOfRejectionReadyTMA2004RequestInfo.intAttendantID

            params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            params(2).Value = _MarkNoticeOfRejectionReadyTMA2004RequestInfo.strNotes

            params(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' As in the acceptance notice, a zero reason becomes NULL. Note that this request type
            ' spells the member intReasonId.
            params(3).Value = IIf(_MarkNoticeOfRejectionReadyTMA2004RequestInfo.intReasonId = 0, Convert.DBNull, _MarkNoticeOfRejectionReadyTMA2004RequestInfo.intReasonId)

            params(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            params(4).Value = _MarkNoticeOfRejectionReadyTMA2004RequestInfo.dtEventDateTime

            params(5) = New SqlParameter("@intStageID", SqlDbType.Int)
            params(5).Value = _MarkNoticeOfRejectionReadyTMA2004RequestInfo.intStageID

            Try

                ' The procedure name must match the database object exactly. If it does not, SQL
                ' Server raises an error that lands in Case Else with its own number and text.
                Dim strReturnedProcessVehicleTicketID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkNoticeOfRejectionReadyTMA2004]", params)
                _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorCode = "000"
                _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorMessage = strReturnedProcessVehicleTicketID
            Catch ex As SqlException
                Select Case ex.Message
                    Case Is = "001"
                        _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorCode = "001"
                        _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case Is = "002"
                        _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorCode = "002"
                        _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                    Case Is = "100"
                        _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorCode = "100"
                        _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Else
                        ' Any other SQL error keeps its number and text.
                        _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorCode = ex.Number
                        _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch generalException As Exception
                _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorCode = "111"
                _MarkNoticeOfRejectionReadyTMA2004ResponseInfo.ErrorMessage = generalException.Message
            Finally
                params = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Runs GTKT_SP_MarkStatDecOOTRejectedTMA2004, the rejection counterpart of
        ''' MarkStatDecOOTAcceptedTMA2004, with the same six parameters in the same order. It reads
        ''' _MarkStatDecOOTRejectedTMA2004RequestInfo and writes
        ''' _MarkStatDecOOTRejectedTMA2004ResponseInfo.
        ''' </summary>
        Public Sub MarkStatDecOOTRejectedTMA2004()

            Dim params As SqlParameter() = New SqlParameter(5) {}
            params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            params(0).Value = _MarkStatDecOOTRejectedTMA2004RequestInfo.intAttendantId

            params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            params(1).Value = _MarkStatDecOOTRejectedTMA2004RequestInfo.intTicketID

            params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            params(2).Value = _MarkStatDecOOTRejectedTMA2004RequestInfo.intStageID

            params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            params(3).Value = _MarkStatDecOOTRejectedTMA2004RequestInfo.dtEventDateTime

            params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            params(4).Value = _MarkStatDecOOTRejectedTMA2004RequestInfo.strNotes

            params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' Zero reason goes to the database as NULL.
            params(5).Value = IIf(_MarkStatDecOOTRejectedTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatDecOOTRejectedTMA2004RequestInfo.intReasonID)

            Try

                ' The result and errors are mapped exactly as in the accepted variant, so callers
                ' can treat both outcomes the same way.
                Dim strReturnedProcessVehicleTicketID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatDecOOTRejectedTMA2004]", params)
                _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorCode = "000"
                _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorMessage = strReturnedProcessVehicleTicketID
            Catch ex As SqlException
                Select Case ex.Message
                    Case Is = "001"
                        _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorCode = "001"
                        _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case Is = "100"
                        _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorCode = "100"
                        _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Is = "002"
                        _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorCode = "002"
                        _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                    Case Else
                        _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorCode = ex.Number
                        _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch generalException As Exception
                ' A general failure reports "111" with the exception text.
                _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorCode = "111"
                _MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorMessage = generalException.Message
            Finally
                params = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Runs GTKT_SP_MarkStatutoryDecReceivedTMA2004, the one method here with ten parameters.
        ''' Besides the common six, it passes an out-of-time flag, an optional assignee and two
        ''' amounts. It reads _MarkStatutoryDecReceivedTMA2004RequestInfo and writes
        ''' _MarkStatutoryDecReceivedTMA2004ResponseInfo.
        ''' </summary>
        Public Sub MarkStatutoryDecReceivedTMA2004()

            ' Upper bound 9 gives ten slots, 0 to 9. All must be assigned before the call, because
            ' each slot is a separate parameter sent to the procedure.
            Dim params As SqlParameter() = New SqlParameter(9) {}
            params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            params(0).Value = _MarkStatutoryDecReceivedTMA2004RequestInfo.intAttendantId

            params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            params(1).Value = _MarkStatutoryDecReceivedTMA2004RequestInfo.intTicketID

            params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            params(2).Value = _MarkStatutoryDecReceivedTMA2004RequestInfo.intStageID

            params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            params(3).Value = _MarkStatutoryDecReceivedTMA2004RequestInfo.dtEventDateTime

            params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            params(4).Value = _MarkStatutoryDecReceivedTMA2004RequestInfo.strNotes

            params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
            params(5).Value = IIf(_MarkStatutoryDecReceivedTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatutoryDecReceivedTMA2004RequestInfo.intReasonID)

            ' Sent as a SQL bit, so the procedure receives a true/false value for whether the
            ' declaration arrived out of time.
            params(6) = New SqlParameter("@bitOutOfTime", SqlDbType.Bit)
            params(6).Value = _MarkStatutoryDecReceivedTMA2004RequestInfo.bitOutOfTime

            params(7) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
            ' Like the reason, an assignee of 0 means "nobody" and is sent as NULL. For example, 0
            ' gives DBNull and 45 gives 45.
            params(7).Value = IIf(_MarkStatutoryDecReceivedTMA2004RequestInfo.intUserAssignedTo = 0, Convert.DBNull, _MarkStatutoryDecReceivedTMA2004RequestInfo.intUserAssignedTo)

            ' Both amounts are declared as 20-character Unicode text rather than a numeric or
            ' money type. The values are handed to the procedure as text, and any numeric parsing
            ' happens on the database side.
            params(8) = New SqlParameter("@monAmountOwned", SqlDbType.NVarChar, 20)
            params(8).Value = _MarkStatutoryDecReceivedTMA2004RequestInfo.monAmountOwned

            params(9) = New SqlParameter("@monAmountPaid", SqlDbType.NVarChar, 20)
            params(9).Value = _MarkStatutoryDecReceivedTMA2004RequestInfo.monAmountPaid

            Try

                ' The call and the response mapping are the same as in the other methods. A
                ' success still yields "000" with the scalar as the message.
                Dim strReturnedProcessVehicleTicketID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatutoryDecReceivedTMA2004]", params)

                _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorCode = "000"
                _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorMessage = strReturnedProcessVehicleTicketID
            Catch ex As SqlException
                ' Checks the same three known message codes as the other methods, here in the
                ' order "001", "002", "100".
                Select Case ex.Message
                    Case Is = "001"
                        _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorCode = "001"
                        _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case Is = "002"
                        _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorCode = "002"
                        _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                    Case Is = "100"
                        _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorCode = "100"
                        _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Else
                        ' Unknown SQL errors report their own number and message.
                        _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorCode = ex.Number
                        _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch generalException As Exception
                ' Any non-SQL failure in this method is reported with the "111" code.
                _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorCode = "111"
                _MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorMessage = generalException.Message
            Finally
                ' Clears only the local reference on every exit path.
                params = Nothing
            End Try

        End Sub

    End Class

End Namespace
