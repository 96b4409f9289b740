' Moves a ticket through representation stages by calling one stored procedure per transition.
' Each method reads its inputs from a matching request-info object on the class and packs them
' into SqlParameters. It then runs the procedure through SqlHelper.ExecuteScalar on
' BO_Common.strConnStr and writes the outcome into a matching response-info object. So a caller
' must fill the request object before the call and read ErrorCode and ErrorMessage after it. "000"
' marks success, procedure-raised codes such as "001", "002" and "100" get fixed user messages,
' and "111" marks a non-SQL failure inside the call.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_TicketTMA2004
    Implements IDisposable


#Region "BO Variables"



#End Region

    ''' <summary>
    ''' Runs GTKT_SP_MarkInformalRepresentationAcceptedTMA2004 for the ticket, stage and attendant
    ''' held in _MarkInformalRepresentationAcceptedTMA2004RequestInfo. It reports the result only
    ''' through _MarkInformalRepresentationAcceptedTMA2004ResponseInfo and has no return value, so
    ''' the response object is the only way to tell success from failure.
    ''' </summary>
    Public Sub MarkInformalRepresentationAcceptedTMA2004()


        ' VB array bounds are inclusive, so (5) gives six slots, 0 to 5, and each is filled below
        ' before the array is passed to SqlHelper.
        Dim sqlParameters(5) As SqlParameter

        sqlParameters(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParameters(0).Value = _MarkInformalRepresentationAcceptedTMA2004RequestInfo.intAttendantId

        sqlParameters(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParameters(1).Value = _MarkInformalRepresentationAcceptedTMA2004RequestInfo.intTicketID

        sqlParameters(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParameters(2).Value = _MarkInformalRepresentationAcceptedTMA2004RequestInfo.intStageID

        sqlParameters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParameters(3).Value = _MarkInformalRepresentationAcceptedTMA2004RequestInfo.dtEventDateTime

        sqlParameters(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParameters(4).Value = _MarkInformalRepresentationAcceptedTMA2004RequestInfo.strNotes

        sqlParameters(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 means no reason and is sent as SQL NULL, so 0 never reaches the
        ' procedure as a real value; for example, intReasonID = 0 gives NULL and intReasonID = 7
        ' gives 7. IIf evaluates both branches and returns Object, which is harmless here because
        ' neither branch has side effects.
        sqlParameters(5).Value = IIf(_MarkInformalRepresentationAcceptedTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkInformalRepresentationAcceptedTMA2004RequestInfo.intReasonID)


        Try
            ' The procedure's single scalar result is converted to String and, on success, passed
            ' back through ErrorMessage rather than a separate field. Callers therefore read the
            ' success payload from ErrorMessage when ErrorCode is "000".
            Dim dtPVRReceivedDateTime As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkInformalRepresentationAcceptedTMA2004]", sqlParameters)

            _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorCode = "000"
            _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorMessage = dtPVRReceivedDateTime

        Catch ex As System.Data.SqlClient.SqlException
            ' The procedure signals known business refusals by raising an error whose message text
            ' is exactly a code, so the match is on Message rather than Number. In this method the
            ' state-conflict code is "001"; a "002" raised here falls to Case Else.
            Select Case ex.Message
                Case "001"
                    _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorCode = "001"
                    _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorCode = "100"
                    _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    ' Unrecognised database errors report the SQL Server error number as the code,
                    ' for example 547 for a constraint violation, and keep the server's own
                    ' message text.
                    _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorCode = ex.Number
                    _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorMessage = ex.Message
            End Select

        Catch ex As Exception
            ' Any other failure inside the Try, such as converting the scalar result to String, is
            ' reported under the fixed code "111" with the exception's own message.
            _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorCode = "111"
            _MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Only clears the local reference; the parameters are not used again after the call.
            sqlParameters = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Same flow and same six parameters as the acceptance method, but against
    ''' GTKT_SP_MarkInformalRepresentationRejectedTMA2004 and its own request and response objects.
    ''' </summary>
    Public Sub MarkInformalRepresentationRejectedTMA2004()


        Dim sqlParameters(5) As SqlParameter

        sqlParameters(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParameters(0).Value = _MarkInformalRepresentationRejectedTMA2004RequestInfo.intAttendantId

        sqlParameters(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParameters(1).Value = _MarkInformalRepresentationRejectedTMA2004RequestInfo.intTicketID

        sqlParameters(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParameters(2).Value = _MarkInformalRepresentationRejectedTMA2004RequestInfo.intStageID

        sqlParameters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParameters(3).Value = _MarkInformalRepresentationRejectedTMA2004RequestInfo.dtEventDateTime

        sqlParameters(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParameters(4).Value = _MarkInformalRepresentationRejectedTMA2004RequestInfo.strNotes

        sqlParameters(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Same NULL mapping as elsewhere: a reason ID of 0 is sent as NULL.
        sqlParameters(5).Value = IIf(_MarkInformalRepresentationRejectedTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkInformalRepresentationRejectedTMA2004RequestInfo.intReasonID)


        Try
            Dim dtPVRReceivedDateTime As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkInformalRepresentationRejectedTMA2004]", sqlParameters)

            _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorCode = "000"
            _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorMessage = dtPVRReceivedDateTime

        Catch ex As System.Data.SqlClient.SqlException
            ' Here the state-conflict code raised by the procedure is "002" rather than "001", so
            ' a "001" message falls to Case Else and is reported under its SQL error number.
            Select Case ex.Message
                Case "002"
                    _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorCode = "002"
                    _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorCode = "100"
                    _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorCode = ex.Number
                    _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorMessage = ex.Message
            End Select

        Catch ex As Exception
            ' Non-SQL failures use the shared "111" code, as in the other methods.
            _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorCode = "111"
            _MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParameters = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Same flow as the informal methods, with one extra optional assignee parameter, against
    ''' GTKT_SP_MarkInRepresentationWithAcknowledgementTMA2004.
    ''' </summary>
    Public Sub MarkInRepresentationWithAcknowledgementTMA2004()


        ' Seven slots, 0 to 6: the six shared parameters plus @intAssignedTo.
        Dim sqlParameters(6) As SqlParameter

        sqlParameters(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParameters(0).Value = _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.intAttendantId

        sqlParameters(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParameters(1).Value = _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.intTicketID

        sqlParameters(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParameters(2).Value = _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.intStageID

        sqlParameters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParameters(3).Value = _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.dtEventDateTime

        sqlParameters(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParameters(4).Value = _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.strNotes

        sqlParameters(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        sqlParameters(5).Value = IIf(_MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.intReasonID)

        sqlParameters(6) = New SqlParameter("@intAssignedTo", SqlDbType.Int)
        ' An assignee of 0 means no one is assigned and is sent as NULL, just like a zero reason
        ' ID.
        sqlParameters(6).Value = IIf(_MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.intAssignedTo = 0, Convert.DBNull, _MarkInRepresentationWithAcknowledgementTMA2004RequestInfo.intAssignedTo)


        Try
            Dim dtPVRReceivedDateTime As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkInRepresentationWithAcknowledgementTMA2004]", sqlParameters)

            _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorCode = "000"
            _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorMessage = dtPVRReceivedDateTime

        Catch ex As System.Data.SqlClient.SqlException
            ' The state-conflict code matched here is "002", the same as in the rejection method.
            Select Case ex.Message
                Case "002"
                    _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorCode = "002"
                    _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorCode = "100"
                    _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorCode = ex.Number
                    _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorMessage = ex.Message
            End Select

        Catch ex As Exception
            _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorCode = "111"
            _MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParameters = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the three Subs, this method also returns a Boolean that is True only when the
    ''' procedure call completes. Every caught failure leaves the return value at its default of
    ''' False, while the response object still carries the code and message.
    ''' </summary>
    Public Function MarkFormalRepresentationReceivedTMA2004() As Boolean


        ' Fifteen slots, 0 to 14, in a different order from the other methods, with the ticket
        ' first. With CommandType.StoredProcedure, SqlClient sends parameters by name, so slot
        ' order does not matter, but each name must match the procedure's parameter.
        Dim sqlParameters(14) As SqlParameter

        sqlParameters(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        sqlParameters(0).Value = _MarkFormalRepresentationReceivedTMA2004RequestInfo.intTicketID

        sqlParameters(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParameters(1).Value = _MarkFormalRepresentationReceivedTMA2004RequestInfo.intAttendantID

        sqlParameters(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParameters(2).Value = _MarkFormalRepresentationReceivedTMA2004RequestInfo.strNotes

        sqlParameters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParameters(3).Value = _MarkFormalRepresentationReceivedTMA2004RequestInfo.dtEventDateTime

        sqlParameters(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        sqlParameters(4).Value = _MarkFormalRepresentationReceivedTMA2004RequestInfo.intStageID

        sqlParameters(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' DBNull.Value is the same value as the Convert.DBNull used by the other methods, so a
        ' zero reason ID is again sent as NULL.
        sqlParameters(5).Value = IIf(_MarkFormalRepresentationReceivedTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.intReasonID)

        sqlParameters(6) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        sqlParameters(6).Value = IIf(_MarkFormalRepresentationReceivedTMA2004RequestInfo.intUserAssignedTo = 0, DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.intUserAssignedTo)

        sqlParameters(7) = New SqlParameter("@strDriverName", SqlDbType.NVarChar, 200)
        ' Driver fields treat both Nothing and "" as absent and send NULL, so the procedure cannot
        ' tell a blank field from a missing one. Each field is typed NVarChar with a size of 200,
        ' and the same rule repeats for every address line, the postcode and the country below.
        sqlParameters(7).Value = IIf(String.IsNullOrEmpty(_MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverName), DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverName)

        sqlParameters(8) = New SqlParameter("@strDriverAddress1", SqlDbType.NVarChar, 200)
        sqlParameters(8).Value = IIf(String.IsNullOrEmpty(_MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress1), DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress1)

        sqlParameters(9) = New SqlParameter("@strDriverAddress2", SqlDbType.NVarChar, 200)
        sqlParameters(9).Value = IIf(String.IsNullOrEmpty(_MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress2), DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress2)

        sqlParameters(10) = New SqlParameter("@strDriverAddress3", SqlDbType.NVarChar, 200)
        sqlParameters(10).Value = IIf(String.IsNullOrEmpty(_MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress3), DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress3)

        sqlParameters(11) = New SqlParameter("@strDriverAddress4", SqlDbType.NVarChar, 200)
        sqlParameters(11).Value = IIf(String.IsNullOrEmpty(_MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress4), DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress4)

        sqlParameters(12) = New SqlParameter("@strDriverAddress5", SqlDbType.NVarChar, 200)
        sqlParameters(12).Value = IIf(String.IsNullOrEmpty(_MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress5), DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverAddress5)

        sqlParameters(13) = New SqlParameter("@strDriverPostcode", SqlDbType.NVarChar, 200)
        sqlParameters(13).Value = IIf(String.IsNullOrEmpty(_MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverPostcode), DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverPostcode)

        sqlParameters(14) = New SqlParameter("@strDriverCountry", SqlDbType.NVarChar, 200)
        sqlParameters(14).Value = IIf(String.IsNullOrEmpty(_MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverCountry), DBNull.Value, _MarkFormalRepresentationReceivedTMA2004RequestInfo.strDriverCountry)


        Try

            ' On success the scalar result, converted to String, is returned through ErrorMessage,
            ' as in the other methods.
            Dim TicketState As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkFormalRepresentationReceivedTMA2004]", sqlParameters)
            _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = "000"
            _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = TicketState
            ' Assigning to the function name sets the return value without leaving the method;
            ' this is the only place it becomes True.
            MarkFormalRepresentationReceivedTMA2004 = True

        Catch ex As System.Data.SqlClient.SqlException
            ' This method matches the same "001" conflict code as the acceptance method, but its
            ' message points the user to the ticket history instead.
            Select Case ex.Message
                Case "001"
                    _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = "001"
                    _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                Case "100"
                    _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = "100"
                    _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = ex.Number
                    _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            ' The method returns False here because the return value was never set.
            _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = "111"
            _MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Only clears the local reference; nothing else holds the array after the call.
            sqlParameters = Nothing
        End Try

    End Function


End Class
End Namespace
