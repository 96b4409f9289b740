' Each public method here runs one ticket action as a stored procedure on the connection string in
' BO_Common.strConnStr. It reads its inputs from a matching request-info field of BO_Ticket, packs
' them into SqlParameter objects and calls SqlHelper.ExecuteScalar. It returns nothing; the
' outcome goes into a matching response-info field as ErrorCode and ErrorMessage. A caller must
' therefore fill the request object before the call and read the response object after it. "000"
' means success, and ErrorMessage then holds the scalar result. A SqlException whose message is
' exactly a short code becomes that code with fixed text, any other SqlException passes its Number
' and message through, and every other exception becomes "111".
Imports Microsoft.VisualBasic
Imports torriZa.DAL
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Data.DataTable


Namespace BO
Partial Public Class BO_Ticket
        Implements IDisposable

#Region "Class Variables"


#End Region

#Region "Class Method"
        ''' <summary>
        ''' Sends the twelve inputs in _unPayPCNRequestInfo to GTKT_SP_UnPayPCN and leaves the
        ''' outcome in _unPayPCNResponseInfo. The Money amounts and their display strings go as
        ''' separate parameters, with a locale ID alongside, so the procedure gets both the numbers
        ''' and text that is already formatted.
        ''' </summary>
        Public Sub unPayPCN()

            Dim cmdParams(12) As SqlParameter
            ' The ticket ID goes as BigInt here but as Int in the other methods of this file, so
            ' only this procedure can accept an ID above 2,147,483,647.
            cmdParams(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            cmdParams(0).Value = _unPayPCNRequestInfo.intTicketID
            cmdParams(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            cmdParams(1).Value = _unPayPCNRequestInfo.intAttendantID
            cmdParams(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            cmdParams(2).Value = _unPayPCNRequestInfo.dtEventDateTime
            cmdParams(3) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
            cmdParams(3).Value = _unPayPCNRequestInfo.ntxtEventNotes
            cmdParams(4) = New SqlParameter("@int_StageID", SqlDbType.Int)
            cmdParams(4).Value = _unPayPCNRequestInfo.intStageID
            cmdParams(5) = New SqlParameter("@mon_PaymentTotal", SqlDbType.Money)
            cmdParams(5).Value = _unPayPCNRequestInfo.monPaymentTotal
            cmdParams(6) = New SqlParameter("@mon_BalanceOutstanding", SqlDbType.Money)
            cmdParams(6).Value = _unPayPCNRequestInfo.monBalanceOutstanding
            ' No size is given for this display parameter, so ADO.NET works out its length from
            ' the value at run time, unlike the two display strings below.
            cmdParams(7) = New SqlParameter("@mon_PaymentTotal_Display", SqlDbType.NVarChar)
            cmdParams(7).Value = _unPayPCNRequestInfo.monPaymentTotalDisplay
            cmdParams(8) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
            ' IIf evaluates both branches and returns Object, and a reason ID of 0 is sent as
            ' DBNull. For example, intReasonID = 0 reaches the procedure as NULL, while
            ' intReasonID = 7 reaches it as 7.
            cmdParams(8).Value = IIf(_unPayPCNRequestInfo.intReasonID = 0, Convert.DBNull, _unPayPCNRequestInfo.intReasonID)
            ' The 20-character size caps what ADO.NET sends, so a longer formatted amount is cut
            ' to its first 20 characters rather than rejected.
            cmdParams(9) = New SqlParameter("@mon_AmountOwed_Display", SqlDbType.NVarChar, 20)
            cmdParams(9).Value = _unPayPCNRequestInfo.monAmountOwedDisplay
            cmdParams(10) = New SqlParameter("@mon_AmountPaidToDate_Display", SqlDbType.NVarChar, 20)
            cmdParams(10).Value = _unPayPCNRequestInfo.monAmountPaidToDateDisplay
            ' The locale ID is capped at 10 characters in the same way.
            cmdParams(11) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            cmdParams(11).Value = _unPayPCNRequestInfo.nvLocaleID

            Try

                ' ExecuteScalar yields the first column of the first row as Object. It is
                ' converted to String implicitly and copied unchanged into ErrorMessage, so on
                ' "000" that field carries the procedure's output rather than error text.
                Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UnPayPCN]", cmdParams)
                _unPayPCNResponseInfo.ErrorCode = "000"
                _unPayPCNResponseInfo.ErrorMessage = strResult

            Catch ex As SqlClient.SqlException
                ' The procedure signals expected business failures by raising an error whose whole
                ' message is a three-digit code. The test is exact string equality: a message of
                ' "002" gives code "002" with "OutstandingbalanceChanged", but "002." or any
                ' longer text falls through to the final branch.
                Dim strSQLException As String = ex.Message
                If strSQLException = "001" Then
                    _unPayPCNResponseInfo.ErrorCode = "001"
                    ' Unlike the other methods here, this one returns short keys such as this one
                    ' instead of full sentences, so whatever shows ErrorMessage for this action
                    ' receives a key.
                    _unPayPCNResponseInfo.ErrorMessage = "WSFinishStateMovedState"
                ElseIf strSQLException = "002" Then
                    _unPayPCNResponseInfo.ErrorCode = "002"
                    _unPayPCNResponseInfo.ErrorMessage = "OutstandingbalanceChanged"
                ElseIf strSQLException = "100" Then
                    _unPayPCNResponseInfo.ErrorCode = "100"
                    _unPayPCNResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                Else
                    ' For any unmatched SQL error, the server's numeric error number becomes
                    ' ErrorCode through implicit conversion. A deadlock, for example, would give
                    ' 1205, and ErrorMessage carries the server's own text.
                    _unPayPCNResponseInfo.ErrorCode = ex.Number
                    _unPayPCNResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                ' Any exception that is not a SqlException is reported as "111" with its message.
                ' This includes an InvalidCastException raised while converting the scalar result
                ' to String.
                _unPayPCNResponseInfo.ErrorCode = "111"
                _unPayPCNResponseInfo.ErrorMessage = ex.Message
            Finally
                ' Setting the local array to Nothing only drops this reference. The parameters are
                ' rebuilt on every call, so nothing carries over from one call to the next.
                cmdParams = Nothing
            End Try

        End Sub
        ''' <summary>
        ''' Sends six inputs from _MarkInAppealRequestInfo to GTKT_SP_MarkInAppeal and fills
        ''' _MarkInAppealResponseInfo. Here the ticket ID is an Int parameter. The stage ID is
        ''' passed as given, so a stage of 0 reaches the procedure as 0; only the reason ID gets the
        ''' zero-to-NULL rule.
        ''' </summary>
        Public Sub MarkInAppeal()

            ' An upper bound of 5 gives six slots, indices 0 to 5, and each slot is filled below.
            Dim cmdParams(5) As SqlParameter
            cmdParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            cmdParams(0).Value = _MarkInAppealRequestInfo.intAttendantId
            cmdParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            cmdParams(1).Value = _MarkInAppealRequestInfo.intTicketID
            cmdParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            cmdParams(2).Value = _MarkInAppealRequestInfo.intStageID
            cmdParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            cmdParams(3).Value = _MarkInAppealRequestInfo.dtEventDateTime
            cmdParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            cmdParams(4).Value = _MarkInAppealRequestInfo.strNotes
            cmdParams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
            cmdParams(5).Value = IIf(_MarkInAppealRequestInfo.intReasonID = 0, Convert.DBNull, _MarkInAppealRequestInfo.intReasonID)

            Try

                Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkInAppeal]", cmdParams)
                _MarkInAppealResponseInfo.ErrorCode = "000"
                _MarkInAppealResponseInfo.ErrorMessage = strResult

            Catch ex As SqlClient.SqlException
                ' The branches test distinct exact strings, so their order does not change the
                ' result. "001" reports a concurrent cancellation, "002" a concurrent state
                ' change, and "100" a target stage that is not among the allowed next stages.
                Dim strSQLException As String = ex.Message
                If strSQLException = "001" Then
                    _MarkInAppealResponseInfo.ErrorCode = "001"
                    _MarkInAppealResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                ElseIf strSQLException = "100" Then
                    _MarkInAppealResponseInfo.ErrorCode = "100"
                    _MarkInAppealResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                ElseIf strSQLException = "002" Then
                    _MarkInAppealResponseInfo.ErrorCode = "002"
                    _MarkInAppealResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                Else
                    _MarkInAppealResponseInfo.ErrorCode = ex.Number
                    _MarkInAppealResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                _MarkInAppealResponseInfo.ErrorCode = "111"
                _MarkInAppealResponseInfo.ErrorMessage = ex.Message
            Finally
                cmdParams = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Sends seven inputs from _WarrantIssuedBailiffInstrRequestInfo to
        ''' GTKT_SP_WarrantIssuedBailiffInstr and fills _WarrantIssuedBailiffInstrResponseInfo. Its
        ''' three error codes and their texts match those in MarkInAppeal and
        ''' MarkNoticeOfAcceptanceReady word for word.
        ''' </summary>
        Public Sub WarrantIssuedBailiffInstr()

            Dim cmdParams(6) As SqlParameter
            cmdParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            cmdParams(0).Value = _WarrantIssuedBailiffInstrRequestInfo.intAttendantId
            cmdParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            cmdParams(1).Value = _WarrantIssuedBailiffInstrRequestInfo.intTicketID
            cmdParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            cmdParams(2).Value = _WarrantIssuedBailiffInstrRequestInfo.intStageID
            cmdParams(3) = New SqlParameter("@intBailiffID", SqlDbType.Int)
            ' The bailiff ID follows the same zero rule as the reason ID: intBailiffID = 0 is sent
            ' as NULL, so 0 never reaches the procedure as a bailiff ID.
            cmdParams(3).Value = IIf(_WarrantIssuedBailiffInstrRequestInfo.intBailiffID = 0, Convert.DBNull, _WarrantIssuedBailiffInstrRequestInfo.intBailiffID)
            cmdParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            cmdParams(4).Value = _WarrantIssuedBailiffInstrRequestInfo.dtEventDateTime
            cmdParams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
            cmdParams(5).Value = _WarrantIssuedBailiffInstrRequestInfo.strNotes
            cmdParams(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
            cmdParams(6).Value = IIf(_WarrantIssuedBailiffInstrRequestInfo.intReasonID = 0, Convert.DBNull, _WarrantIssuedBailiffInstrRequestInfo.intReasonID)

            Try

                Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_WarrantIssuedBailiffInstr]", cmdParams)
                _WarrantIssuedBailiffInstrResponseInfo.ErrorCode = "000"
                _WarrantIssuedBailiffInstrResponseInfo.ErrorMessage = strResult

            Catch ex As SqlClient.SqlException
                Dim strSQLException As String = ex.Message
                ' The codes are the same set as in MarkInAppeal, only tested in a different order.
                If strSQLException = "001" Then
                    _WarrantIssuedBailiffInstrResponseInfo.ErrorCode = "001"
                    _WarrantIssuedBailiffInstrResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                ElseIf strSQLException = "002" Then
                    _WarrantIssuedBailiffInstrResponseInfo.ErrorCode = "002"
                    _WarrantIssuedBailiffInstrResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                ElseIf strSQLException = "100" Then
                    _WarrantIssuedBailiffInstrResponseInfo.ErrorCode = "100"
                    _WarrantIssuedBailiffInstrResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Else
                    _WarrantIssuedBailiffInstrResponseInfo.ErrorCode = ex.Number
                    _WarrantIssuedBailiffInstrResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                _WarrantIssuedBailiffInstrResponseInfo.ErrorCode = "111"
                _WarrantIssuedBailiffInstrResponseInfo.ErrorMessage = ex.Message
            Finally
                cmdParams = Nothing
            End Try

        End Sub
        ''' <summary>
        ''' Sends ten inputs from _AddWitnessRequestInfo to GTKT_SP_AddWitness and fills
        ''' _AddWitnessResponseInfo. It recognises "001", "002" and "003" but has no "100" branch.
        ''' If the procedure raised "100" here, the caller would get the server's error number and
        ''' the raw "100" text.
        ''' </summary>
        Public Sub AddWitness()


            Dim cmdParams(9) As SqlParameter
            cmdParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            cmdParams(0).Value = _AddWitnessRequestInfo.intAttendantId
            cmdParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            cmdParams(1).Value = _AddWitnessRequestInfo.intTicketID
            cmdParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            cmdParams(2).Value = _AddWitnessRequestInfo.intStageID
            ' The name is capped at 100 characters and the address, on the next parameter, at 300.
            ' ADO.NET cuts longer values to those lengths instead of failing.
            cmdParams(3) = New SqlParameter("@nvWitnessName", SqlDbType.NVarChar, 100)
            cmdParams(3).Value = _AddWitnessRequestInfo.nvWitnessName
            cmdParams(4) = New SqlParameter("@nvWitnessAddress", SqlDbType.NVarChar, 300)
            cmdParams(4).Value = _AddWitnessRequestInfo.nvWitnessAddress
            ' The two Bit parameters take the request's flags, so True is stored as 1 and False as
            ' 0.
            cmdParams(5) = New SqlParameter("@bitStatementReq", SqlDbType.Bit)
            cmdParams(5).Value = _AddWitnessRequestInfo.bitStatementReq
            cmdParams(6) = New SqlParameter("@bitPresenceReq", SqlDbType.Bit)
            cmdParams(6).Value = _AddWitnessRequestInfo.bitPresenceReq
            cmdParams(7) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            cmdParams(7).Value = _AddWitnessRequestInfo.dtEventDateTime
            cmdParams(8) = New SqlParameter("@strNotes", SqlDbType.NText)
            cmdParams(8).Value = _AddWitnessRequestInfo.strNotes
            cmdParams(9) = New SqlParameter("@intReasonID", SqlDbType.Int)
            cmdParams(9).Value = IIf(_AddWitnessRequestInfo.intReasonID = 0, Convert.DBNull, _AddWitnessRequestInfo.intReasonID)

            Try

                Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddWitness]", cmdParams)
                _AddWitnessResponseInfo.ErrorCode = "000"
                _AddWitnessResponseInfo.ErrorMessage = strResult

            Catch ex As SqlClient.SqlException
                Dim strSQLException As String = ex.Message
                ' In this method "001" carries its own text about the ticket having been marked as
                ' paid, not the cancellation text used by MarkInAppeal.
                If strSQLException = "001" Then
                    _AddWitnessResponseInfo.ErrorCode = "001"
                    _AddWitnessResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as it has been marked as 'paid'. If the PVT was not paid at the start of this session, another user may have marked it as paid while you have been setting up the page. Please check the events of the PVT to check what has occurred, and contact the user and your administrator to agree corrective action, if required."
                ElseIf strSQLException = "002" Then
                    _AddWitnessResponseInfo.ErrorCode = "002"
                    _AddWitnessResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                ElseIf strSQLException = "003" Then
                    ' "003" is handled only in this method; per its text, the action is refused
                    ' while no hearing date is set.
                    _AddWitnessResponseInfo.ErrorCode = "003"
                    _AddWitnessResponseInfo.ErrorMessage = "This action is not permitted on this PVT as no hearing date has been set."
                Else
                    _AddWitnessResponseInfo.ErrorCode = ex.Number
                    _AddWitnessResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                _AddWitnessResponseInfo.ErrorCode = "111"
                _AddWitnessResponseInfo.ErrorMessage = ex.Message
            Finally
                cmdParams = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Sends seven inputs from _RemoveWitnessRequestInfo to GTKT_SP_RemoveWitness and fills
        ''' _RemoveWitnessResponseInfo. Only "001" and "002" get fixed texts. A "003" or "100"
        ''' raised here would come back as the server's error number with the bare code as the
        ''' message.
        ''' </summary>
        Public Sub RemoveWitness()


            Dim cmdParams(6) As SqlParameter
            cmdParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            cmdParams(0).Value = _RemoveWitnessRequestInfo.intAttendantId
            cmdParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            cmdParams(1).Value = _RemoveWitnessRequestInfo.intTicketID
            cmdParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            cmdParams(2).Value = _RemoveWitnessRequestInfo.intStageID
            cmdParams(3) = New SqlParameter("@intWitnessID", SqlDbType.Int)
            ' A witness ID of 0 is sent as NULL, so the procedure receives NULL and not a literal
            ' 0 when no witness ID is set.
            cmdParams(3).Value = IIf(_RemoveWitnessRequestInfo.intWitnessID = 0, Convert.DBNull, _RemoveWitnessRequestInfo.intWitnessID)
            cmdParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            cmdParams(4).Value = _RemoveWitnessRequestInfo.dtEventDateTime
            cmdParams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
            cmdParams(5).Value = _RemoveWitnessRequestInfo.strNotes
            cmdParams(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
            cmdParams(6).Value = IIf(_RemoveWitnessRequestInfo.intReasonID = 0, Convert.DBNull, _RemoveWitnessRequestInfo.intReasonID)

            Try

                Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RemoveWitness]", cmdParams)
                _RemoveWitnessResponseInfo.ErrorCode = "000"
                _RemoveWitnessResponseInfo.ErrorMessage = strResult

            Catch ex As SqlClient.SqlException
                Dim strSQLException As String = ex.Message
                ' These two texts are the same as AddWitness's "001" and "002", so a caller can
                ' show both witness actions' failures the same way.
                If strSQLException = "001" Then
                    _RemoveWitnessResponseInfo.ErrorCode = "001"
                    _RemoveWitnessResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as it has been marked as 'paid'. If the PVT was not paid at the start of this session, another user may have marked it as paid while you have been setting up the page. Please check the events of the PVT to check what has occurred, and contact the user and your administrator to agree corrective action, if required."
                ElseIf strSQLException = "002" Then
                    _RemoveWitnessResponseInfo.ErrorCode = "002"
                    _RemoveWitnessResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."

                Else
                    _RemoveWitnessResponseInfo.ErrorCode = ex.Number
                    _RemoveWitnessResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                _RemoveWitnessResponseInfo.ErrorCode = "111"
                _RemoveWitnessResponseInfo.ErrorMessage = ex.Message
            Finally
                cmdParams = Nothing
            End Try

        End Sub
        ''' <summary>
        ''' Sends six inputs from _MarkNoticeOfAcceptanceReadyRequestInfo to
        ''' GTKT_SP_MarkNoticeOfAcceptanceReady and fills _MarkNoticeOfAcceptanceReadyResponseInfo.
        ''' The parameters are listed in a different order from the other methods, with the ticket
        ''' first and the stage last. SqlClient binds stored-procedure parameters by name, so that
        ''' order does not affect the call.
        ''' </summary>
        Public Sub MarkNoticeOfAcceptanceReady()

            Dim cmdParams(5) As SqlParameter
            cmdParams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
            cmdParams(0).Value = _MarkNoticeOfAcceptanceReadyRequestInfo.intTicketID
            cmdParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            cmdParams(1).Value = _MarkNoticeOfAcceptanceReadyRequestInfo.intAttendantID
            cmdParams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            cmdParams(2).Value = _MarkNoticeOfAcceptanceReadyRequestInfo.strNotes
            cmdParams(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' intReasonId and intReasonID differ only in case, which Visual Basic ignores; the
            ' zero-to-NULL rule is the same as in the other methods.
            cmdParams(3).Value = IIf(_MarkNoticeOfAcceptanceReadyRequestInfo.intReasonId = 0, Convert.DBNull, _MarkNoticeOfAcceptanceReadyRequestInfo.intReasonId)
            cmdParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            cmdParams(4).Value = _MarkNoticeOfAcceptanceReadyRequestInfo.dtEventDateTime
            cmdParams(5) = New SqlParameter("@intStageID", SqlDbType.Int)
            cmdParams(5).Value = _MarkNoticeOfAcceptanceReadyRequestInfo.intStageID

            Try

                Dim strResult As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkNoticeOfAcceptanceReady]", cmdParams)
                _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorCode = "000"
                _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorMessage = strResult

            Catch ex As SqlClient.SqlException
                Dim strSQLException As String = ex.Message
                ' The code set and texts match WarrantIssuedBailiffInstr's. A code the procedure
                ' raises beyond these three reaches the caller as the server's error number and
                ' raw message.
                If strSQLException = "001" Then
                    _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorCode = "001"
                    _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                ElseIf strSQLException = "002" Then
                    _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorCode = "002"
                    _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                ElseIf strSQLException = "100" Then
                    _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorCode = "100"
                    _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Else
                    _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorCode = ex.Number
                    _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorCode = "111"
                _MarkNoticeOfAcceptanceReadyResponseInfo.ErrorMessage = ex.Message
            Finally
                cmdParams = Nothing
            End Try

        End Sub
#End Region
    End Class


End Namespace
