' Three ticket operations work the same way: each reads a request object from a class field,
' builds an array of SqlParameter objects for one stored procedure, runs it through SqlHelper on
' BO_Common.strConnStr, and writes an ErrorCode and ErrorMessage into a matching response field.
' Callers must fill the request field before the call and read the response field afterwards,
' because the methods return nothing. Success always sets "000". A SqlException whose message text
' is exactly "001" or "002" becomes that code with a fixed message; other SqlExceptions report
' their Number, and any other exception reports "111". Parameters are built outside the Try block,
' so an exception thrown while building them reaches the caller instead of the response.
Imports System.Data.SqlClient

Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Ticket : Implements IDisposable

    ''' <summary>
    ''' Sends every editable ticket field in one call; the operation name in parameter 0 and all 27
    ''' parameters must stay in step with what GTKT_SP_EditTicket expects.
    ''' </summary>
    Public Sub editTicketDetails()

        ' An upper bound of 26 gives 27 slots, indexes 0 to 26, and each one is filled below.
        Dim sqlParam(26) As SqlParameter

        sqlParam(0) = New SqlParameter("@strOperation", SqlDbType.NVarChar, 100)
        sqlParam(0).Value = "editTicketDetails"
        sqlParam(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        sqlParam(1).Value = _editRequestInfo.intTicketID
        sqlParam(2) = New SqlParameter("@int_EZoneID", SqlDbType.Int)
        ' IIf evaluates both branches and returns Object, so a nullable with a value is boxed as
        ' its underlying value and an empty nullable becomes DBNull, which the procedure receives
        ' as SQL NULL.
        sqlParam(2).Value = IIf(_editRequestInfo.intEZoneID.HasValue, _editRequestInfo.intEZoneID, DBNull.Value)
        sqlParam(3) = New SqlParameter("@dt_TaxExpireDate", SqlDbType.DateTime)
        sqlParam(3).Value = IIf(_editRequestInfo.dtTaxExpireDate.HasValue, _editRequestInfo.dtTaxExpireDate, DBNull.Value)
        sqlParam(4) = New SqlParameter("@int_TaxTypeID", SqlDbType.Int)
        sqlParam(4).Value = IIf(_editRequestInfo.intTaxTypeID.HasValue, _editRequestInfo.intTaxTypeID, DBNull.Value)
        sqlParam(5) = New SqlParameter("@nv_TaxNumber", SqlDbType.NVarChar, 20)
        ' An empty string is sent as NULL rather than as an empty string. If the string is
        ' Nothing, Equals throws NullReferenceException here, before the Try block.
        sqlParam(5).Value = IIf(Not _editRequestInfo.nvTaxNumber.Equals(String.Empty), _editRequestInfo.nvTaxNumber, DBNull.Value)
        sqlParam(6) = New SqlParameter("@mon_RefundAmount", SqlDbType.Money)
        sqlParam(6).Value = IIf(_editRequestInfo.monRefundAmount.HasValue, _editRequestInfo.monRefundAmount, DBNull.Value)
        sqlParam(7) = New SqlParameter("@dt_RefundDate", SqlDbType.DateTime)
        sqlParam(7).Value = IIf(_editRequestInfo.dtRefundDate.HasValue, _editRequestInfo.dtRefundDate, DBNull.Value)
        sqlParam(8) = New SqlParameter("@nv_RefundChequeNumber", SqlDbType.NVarChar, 35)
        sqlParam(8).Value = IIf(Not _editRequestInfo.nvRefundChequeNumber.Equals(String.Empty), _editRequestInfo.nvRefundChequeNumber, DBNull.Value)
        sqlParam(9) = New SqlParameter("@nv_RefundContactName", SqlDbType.NVarChar, 50)
        sqlParam(9).Value = IIf(Not _editRequestInfo.nvRefundContactName.Equals(String.Empty), _editRequestInfo.nvRefundContactName, DBNull.Value)
        sqlParam(10) = New SqlParameter("@dt_WriteOffDate", SqlDbType.DateTime)
        sqlParam(10).Value = IIf(_editRequestInfo.dtWriteOffDate.HasValue, _editRequestInfo.dtWriteOffDate, DBNull.Value)
        sqlParam(11) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        sqlParam(11).Value = IIf(_editRequestInfo.intReasonID.HasValue, _editRequestInfo.intReasonID, DBNull.Value)
        sqlParam(12) = New SqlParameter("@bit_IsPaid", SqlDbType.Bit)
        ' Passed as is with no NULL mapping, so the procedure always gets an explicit paid flag.
        sqlParam(12).Value = _editRequestInfo.bitIsPaid
        sqlParam(13) = New SqlParameter("@nv_VehicleDriverName", SqlDbType.NVarChar, 100)
        sqlParam(13).Value = IIf(Not _editRequestInfo.nvVehicleDriverName.Equals(String.Empty), _editRequestInfo.nvVehicleDriverName, DBNull.Value)
        sqlParam(14) = New SqlParameter("@nv_VehicleDriverAddr1", SqlDbType.NVarChar, 100)
        sqlParam(14).Value = IIf(Not _editRequestInfo.nvVehicleDriverAddr1.Equals(String.Empty), _editRequestInfo.nvVehicleDriverAddr1, DBNull.Value)
        sqlParam(15) = New SqlParameter("@nv_VehicleDriverAddr2", SqlDbType.NVarChar, 100)
        sqlParam(15).Value = IIf(Not _editRequestInfo.nvVehicleDriverAddr2.Equals(String.Empty), _editRequestInfo.nvVehicleDriverAddr2, DBNull.Value)
        sqlParam(16) = New SqlParameter("@nv_VehicleDriverAddr3", SqlDbType.NVarChar, 100)
        sqlParam(16).Value = IIf(Not _editRequestInfo.nvVehicleDriverAddr3.Equals(String.Empty), _editRequestInfo.nvVehicleDriverAddr3, DBNull.Value)
        sqlParam(17) = New SqlParameter("@nv_VehicleDriverAddr4", SqlDbType.NVarChar, 100)
        sqlParam(17).Value = IIf(Not _editRequestInfo.nvVehicleDriverAddr4.Equals(String.Empty), _editRequestInfo.nvVehicleDriverAddr4, DBNull.Value)
        sqlParam(18) = New SqlParameter("@nv_VehicleDriverAddr5", SqlDbType.NVarChar, 100)
        sqlParam(18).Value = IIf(Not _editRequestInfo.nvVehicleDriverAddr5.Equals(String.Empty), _editRequestInfo.nvVehicleDriverAddr5, DBNull.Value)
        sqlParam(19) = New SqlParameter("@nv_VehicleDriverPostCode", SqlDbType.NVarChar, 100)
        sqlParam(19).Value = IIf(Not _editRequestInfo.nvVehicleDriverPostCode.Equals(String.Empty), _editRequestInfo.nvVehicleDriverPostCode, DBNull.Value)
        sqlParam(20) = New SqlParameter("@nv_VehicleDriverCountry", SqlDbType.NVarChar, 100)
        sqlParam(20).Value = IIf(Not _editRequestInfo.nvVehicleDriverCountry.Equals(String.Empty), _editRequestInfo.nvVehicleDriverCountry, DBNull.Value)
        sqlParam(21) = New SqlParameter("@ntxt_Notes", SqlDbType.NText)
        sqlParam(21).Value = IIf(Not _editRequestInfo.ntxtNotes.Equals(String.Empty), _editRequestInfo.ntxtNotes, DBNull.Value)
        sqlParam(22) = New SqlParameter("@int_UserAssignedTo", SqlDbType.Int)
        ' Sent directly, so 0 reaches the procedure as 0. The two other methods turn 0 into NULL
        ' for their assignee.
        sqlParam(22).Value = _editRequestInfo.intUserAssignedTo

        sqlParam(23) = New SqlParameter("@nv_CaseNumber", SqlDbType.NVarChar, 50)
        ' The same empty-to-NULL rule as the fields above, with the IIf branches in the opposite
        ' order.
        sqlParam(23).Value = IIf(_editRequestInfo.nvCaseNumber.Equals(String.Empty), DBNull.Value, _editRequestInfo.nvCaseNumber)
        sqlParam(24) = New SqlParameter("@int_HearingTypeID", SqlDbType.Int)
        ' If/Else gives the same result as the IIf pattern above but reads .Value only when a
        ' value is present.
        If _editRequestInfo.intHearingTypeID.HasValue Then
            sqlParam(24).Value = _editRequestInfo.intHearingTypeID.Value
        Else
            sqlParam(24).Value = DBNull.Value
        End If
        sqlParam(25) = New SqlParameter("@dt_CaseHearingDate", SqlDbType.DateTime)
        If _editRequestInfo.dtCaseHearingDate.HasValue Then
            sqlParam(25).Value = _editRequestInfo.dtCaseHearingDate.Value
        Else
            sqlParam(25).Value = DBNull.Value
        End If
        sqlParam(26) = New SqlParameter("@dt_EvidenceSubmitBy", SqlDbType.DateTime)
        If _editRequestInfo.dtEvidenceSubmitBy.HasValue Then
            sqlParam(26).Value = _editRequestInfo.dtEvidenceSubmitBy.Value
        Else
            sqlParam(26).Value = DBNull.Value
        End If

        Try
            ' Any return value or row count is ignored; if the call does not throw, the edit
            ' counts as successful.
            SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[DBO].[GTKT_SP_EditTicket]", sqlParam)
            _editResponseInfo.ErrorCode = "000"
            _editResponseInfo.ErrorMessage = "PCN details updated successfully."
        Catch exSql As SqlException
            Dim strMessage As String = exSql.Message
            ' Only an error whose message text is exactly "002" gets the fixed explanation; any
            ' longer or different text falls through to the generic branch.
            If strMessage = "002" Then
                _editResponseInfo.ErrorCode = "002"
                _editResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            Else
                ' The SQL error number becomes the code, so for example error 547 gives ErrorCode
                ' "547", with the server message passed through unchanged.
                _editResponseInfo.ErrorCode = CStr(exSql.Number)
                _editResponseInfo.ErrorMessage = exSql.Message
            End If
        Catch ex As Exception
            ' Non-SQL failures all share code "111", so callers can tell them apart from database
            ' errors only by this code.
            _editResponseInfo.ErrorCode = "111"
            _editResponseInfo.ErrorMessage = ex.Message
        Finally
            ' This only clears the local reference; the parameters are not reused after the call.
            sqlParam = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Records extra days for a ticket through GTKT_SP_AllowAdditionalDays and stores the
    ''' procedure's scalar result as the success message.
    ''' </summary>
    Public Sub addAdditionalDays()

        ' Twelve slots are declared; the code below fills indexes 0 to 10.
        Dim sqlParam(11) As SqlParameter

        sqlParam(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        sqlParam(0).Value = _allowAdditionalDaysRequestInfo.intTicketID

        sqlParam(1) = New SqlParameter("@dt_NextStageDate", SqlDbType.DateTime)
        ' The next stage date is sent twice, here as a DateTime and below as text in parameter 7,
        ' so the caller must keep both request fields consistent.
        sqlParam(1).Value = _allowAdditionalDaysRequestInfo.dtNextStageDate

        sqlParam(2) = New SqlParameter("@ntxt_Notes", SqlDbType.NText)
        sqlParam(2).Value = _allowAdditionalDaysRequestInfo.ntxtNotes

        sqlParam(3) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        sqlParam(3).Value = _allowAdditionalDaysRequestInfo.intAttendantID

        sqlParam(4) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        sqlParam(4).Value = _allowAdditionalDaysRequestInfo.dtEventDateTime

        sqlParam(5) = New SqlParameter("@int_StageID", SqlDbType.Int)
        sqlParam(5).Value = _allowAdditionalDaysRequestInfo.intStageID

        sqlParam(6) = New SqlParameter("@int_NoOfDays", SqlDbType.Int)
        sqlParam(6).Value = _allowAdditionalDaysRequestInfo.intNoOfDays

        sqlParam(7) = New SqlParameter("@nv_NextStageDate", SqlDbType.NVarChar, 50)
        sqlParam(7).Value = _allowAdditionalDaysRequestInfo.nvNextStageDate

        sqlParam(8) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' Zero means no reason and is sent as NULL. For example, intReasonID 0 gives DBNull, while
        ' 5 gives 5.
        sqlParam(8).Value = IIf(_allowAdditionalDaysRequestInfo.intReasonID = 0, DBNull.Value, _allowAdditionalDaysRequestInfo.intReasonID)

        sqlParam(9) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        ' The assignee follows the same zero-to-NULL rule as the reason.
        sqlParam(9).Value = IIf(_allowAdditionalDaysRequestInfo.intAssignedTo = 0, DBNull.Value, _allowAdditionalDaysRequestInfo.intAssignedTo)

        sqlParam(10) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        sqlParam(10).Value = _allowAdditionalDaysRequestInfo.nvLocaleID

        Try
            ' ExecuteScalar returns the first column of the first row. CStr turns it into the
            ' message text, and a DBNull result makes CStr throw InvalidCastException, which the
            ' general handler reports as "111".
            Dim strResult As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AllowAdditionalDays]", sqlParam))
            _allowAdditionalDaysResponseInfo.ErrorCode = "000"
            _allowAdditionalDaysResponseInfo.ErrorMessage = strResult
        Catch exSql As SqlException
            Dim strMessage As String = exSql.Message
            ' Unlike the edit method, the mapped messages here are short key strings rather than
            ' sentences; callers comparing ErrorMessage must use these exact values.
            If strMessage = "001" Then
                _allowAdditionalDaysResponseInfo.ErrorCode = "001"
                _allowAdditionalDaysResponseInfo.ErrorMessage = "PCNCancelled"
            ElseIf strMessage = "002" Then
                _allowAdditionalDaysResponseInfo.ErrorCode = "002"
                _allowAdditionalDaysResponseInfo.ErrorMessage = "WSAssinTicketError2"
            Else
                ' Other database errors report their SQL error number and raw message, as in the
                ' edit method.
                _allowAdditionalDaysResponseInfo.ErrorCode = CStr(exSql.Number)
                _allowAdditionalDaysResponseInfo.ErrorMessage = exSql.Message
            End If
        Catch ex As Exception
            ' Any non-SQL failure, including the conversion of the scalar result, ends up here
            ' with code "111".
            _allowAdditionalDaysResponseInfo.ErrorCode = "111"
            _allowAdditionalDaysResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParam = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Moves a ticket back into a named state through GTKT_SP_RestartState and keeps the
    ''' procedure's scalar result as the success message.
    ''' </summary>
    Public Sub RestartState()

        ' Twelve slots again, with indexes 0 to 10 filled below.
        Dim sqlParam(11) As SqlParameter

        ' Parameter names here have no underscores, unlike the other two procedures, so each name
        ' must match this procedure's own signature.
        sqlParam(0) = New SqlParameter("@intTicketId", SqlDbType.BigInt)
        sqlParam(0).Value = _RestartStateRequestInfo.intTicketID

        sqlParam(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParam(1).Value = _RestartStateRequestInfo.intAttendantID

        sqlParam(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParam(2).Value = _RestartStateRequestInfo.strNotes

        sqlParam(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParam(3).Value = _RestartStateRequestInfo.dtEventDateTime

        ' The target state is passed by name, with a maximum length of 100 characters.
        sqlParam(4) = New SqlParameter("@nvStateName", SqlDbType.NVarChar, 100)
        sqlParam(4).Value = _RestartStateRequestInfo.strStateName

        sqlParam(5) = New SqlParameter("@dtNextStateDate", SqlDbType.DateTime)
        sqlParam(5).Value = _RestartStateRequestInfo.dtNextStateDate

        sqlParam(6) = New SqlParameter("@intStageId", SqlDbType.Int)
        sqlParam(6).Value = _RestartStateRequestInfo.intStageID

        ' The date format is passed to the procedure along with the dates themselves; the code
        ' does not parse or use it.
        sqlParam(7) = New SqlParameter("@nvReturnDateFormat", SqlDbType.NVarChar, 50)
        sqlParam(7).Value = _RestartStateRequestInfo.strReturnDateFormat

        sqlParam(8) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' Zero reason and zero assignee are both sent as NULL, the same as in addAdditionalDays.
        sqlParam(8).Value = IIf(_RestartStateRequestInfo.intReasonID = 0, DBNull.Value, _RestartStateRequestInfo.intReasonID)

        sqlParam(9) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        sqlParam(9).Value = IIf(_RestartStateRequestInfo.intUserAssignedTo = 0, DBNull.Value, _RestartStateRequestInfo.intUserAssignedTo)

        sqlParam(10) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 50)
        ' The locale parameter allows 50 characters here, against 10 in addAdditionalDays.
        sqlParam(10).Value = _RestartStateRequestInfo.nvLocaleID

        Try
            ' The scalar result is converted with CStr and becomes the success message under code
            ' "000", with the same DBNull behaviour as in addAdditionalDays.
            Dim strResult As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RestartState]", sqlParam))
            _RestartStateResponseInfo.ErrorCode = "000"
            _RestartStateResponseInfo.ErrorMessage = strResult
        Catch exSql As SqlException
            Dim strMessage As String = exSql.Message
            ' Code "002" here maps to a different key than in addAdditionalDays, so the same code
            ' means different things depending on the method.
            If strMessage = "001" Then
                _RestartStateResponseInfo.ErrorCode = "001"
                _RestartStateResponseInfo.ErrorMessage = "PCNCancelled"
            ElseIf strMessage = "002" Then
                _RestartStateResponseInfo.ErrorCode = "002"
                _RestartStateResponseInfo.ErrorMessage = "WSPCNMovedToAnotherState"
            Else
                _RestartStateResponseInfo.ErrorCode = CStr(exSql.Number)
                _RestartStateResponseInfo.ErrorMessage = exSql.Message
            End If
        Catch ex As Exception
            ' Non-SQL exceptions are reported with code "111" and their own message.
            _RestartStateResponseInfo.ErrorCode = "111"
            _RestartStateResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParam = Nothing
        End Try

    End Sub

End Class
End Namespace
