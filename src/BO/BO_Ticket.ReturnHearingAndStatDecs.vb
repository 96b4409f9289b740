' Records workflow actions on a PVT by calling one stored procedure per action: ReturnToNTO,
' AddHearingDate, MarkAppealWithdrawn, MarkStatDecAccepted, MarkStatDecRejected and
' MarkStatDecOOTAccepted. Each method reads its inputs from a matching request-info field of
' BO_Ticket and packs them into named SQL parameters. It runs the procedure through
' SqlHelper.ExecuteScalar and writes a code and message into a matching response-info field.
' Callers must fill the request field before the call and read the response field afterwards,
' since apart from MarkAppealWithdrawn's Boolean nothing else is returned. Procedure-signalled
' failures arrive as SqlExceptions whose message is a bare code such as 001, 002 or 100, and these
' become fixed user-facing texts; other database errors keep the server's number and message, and
' any other exception becomes code 111.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable


#Region "Classes"







#End Region

#Region "Functions"
    ''' <summary>
    ''' Sends _ReturnToNTORequestInfo to GTKT_SP_ReturnToNTO, together with the owner's name, five
    ''' address lines, postcode and country. The outcome goes into _ReturnToNTOResponseInfo. Nothing
    ''' is returned, so the response field is the only way a caller learns whether the move
    ''' succeeded.
    ''' </summary>
    Public Sub ReturnToNTO()
        ' A VB array bound of 14 gives fifteen slots, indexes 0 to 14, and each one is filled
        ' below. Adding a parameter means raising this bound by one as well, or the new index
        ' assignment throws IndexOutOfRangeException.
        Dim params(14) As SqlClient.SqlParameter


        params(0) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _ReturnToNTORequestInfo.intAttendantId

        params(1) = New SqlClient.SqlParameter("@intTicketID", SqlDbType.Int)
        params(1).Value = _ReturnToNTORequestInfo.intTicketID

        params(2) = New SqlClient.SqlParameter("@intStageID", SqlDbType.Int)
        params(2).Value = _ReturnToNTORequestInfo.intStageID

        params(3) = New SqlClient.SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(3).Value = _ReturnToNTORequestInfo.dtEventDateTime

        params(4) = New SqlClient.SqlParameter("@nvOwnerName", SqlDbType.NVarChar, 100)
        ' An empty owner field is sent as SQL NULL rather than as an empty string. IIf evaluates
        ' both of its branches and Equals is called on the field itself, so a Nothing field throws
        ' here. Every parameter is built before the Try, so any exception at this stage reaches
        ' the caller instead of being recorded as code 111.
        params(4).Value = IIf(_ReturnToNTORequestInfo.nvOwnerName.Equals(String.Empty), Convert.DBNull, _ReturnToNTORequestInfo.nvOwnerName)

        params(5) = New SqlClient.SqlParameter("@nvOwnerAddress1", SqlDbType.NVarChar, 100)
        params(5).Value = IIf(_ReturnToNTORequestInfo.nvOwnerAddress1.Equals(String.Empty), Convert.DBNull, _ReturnToNTORequestInfo.nvOwnerAddress1)

        params(6) = New SqlClient.SqlParameter("@nvOwnerAddress2", SqlDbType.NVarChar, 100)
        params(6).Value = IIf(_ReturnToNTORequestInfo.nvOwnerAddress2.Equals(String.Empty), Convert.DBNull, _ReturnToNTORequestInfo.nvOwnerAddress2)

        params(7) = New SqlClient.SqlParameter("@nvOwnerAddress3", SqlDbType.NVarChar, 100)
        params(7).Value = IIf(_ReturnToNTORequestInfo.nvOwnerAddress3.Equals(String.Empty), Convert.DBNull, _ReturnToNTORequestInfo.nvOwnerAddress3)

        params(8) = New SqlClient.SqlParameter("@nvOwnerAddress4", SqlDbType.NVarChar, 100)
        params(8).Value = IIf(_ReturnToNTORequestInfo.nvOwnerAddress4.Equals(String.Empty), Convert.DBNull, _ReturnToNTORequestInfo.nvOwnerAddress4)

        params(9) = New SqlClient.SqlParameter("@nvOwnerAddress5", SqlDbType.NVarChar, 100)
        params(9).Value = IIf(_ReturnToNTORequestInfo.nvOwnerAddress5.Equals(String.Empty), Convert.DBNull, _ReturnToNTORequestInfo.nvOwnerAddress5)

        params(10) = New SqlClient.SqlParameter("@nvOwnerPostCode", SqlDbType.NVarChar, 100)
        params(10).Value = IIf(_ReturnToNTORequestInfo.nvOwnerPostCode.Equals(String.Empty), Convert.DBNull, _ReturnToNTORequestInfo.nvOwnerPostCode)

        params(11) = New SqlClient.SqlParameter("@nvOwnerCountry", SqlDbType.NVarChar, 100)
        params(11).Value = IIf(_ReturnToNTORequestInfo.nvOwnerCountry.Equals(String.Empty), Convert.DBNull, _ReturnToNTORequestInfo.nvOwnerCountry)

        ' Notes are passed through unchanged: an empty notes string is not turned into NULL,
        ' unlike the owner fields.
        params(12) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        params(12).Value = _ReturnToNTORequestInfo.strNotes

        params(13) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 means "no reason" and is sent as NULL. For example, intReasonID = 0
        ' gives DBNull, and intReasonID = 7 gives 7.
        params(13).Value = IIf(_ReturnToNTORequestInfo.intReasonID = 0, Convert.DBNull, _ReturnToNTORequestInfo.intReasonID)

        params(14) = New SqlClient.SqlParameter("@monAdditionalCharge", SqlDbType.Money)
        ' The additional charge is sent as is, so a charge of 0 reaches the procedure as 0 and not
        ' as NULL.
        params(14).Value = _ReturnToNTORequestInfo.monAdditionalCharge


        Try
            Dim strResult As String
            ' The procedure's single scalar result is converted to a String and kept as the
            ' success message. Parameters bind by name because the command type is
            ' StoredProcedure, so their order in the array does not matter.
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReturnToNTO]", params)
            ' Code 000 marks success. On this path ErrorMessage carries the procedure's returned
            ' text rather than an error.
            _ReturnToNTOResponseInfo.ErrorCode = "000"
            _ReturnToNTOResponseInfo.ErrorMessage = strResult
        Catch sqlex As SqlException
            Dim strError As String
            strError = sqlex.Message
            ' The procedure signals business failures by raising an error whose whole message is a
            ' code. The comparison is exact, so a message with any extra text falls through to the
            ' generic branch below.
            If strError = "001" Then
                _ReturnToNTOResponseInfo.ErrorCode = "001"
                ' In this method codes 001 and 002 produce the same text, so a caller can tell
                ' them apart only by ErrorCode.
                _ReturnToNTOResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            ElseIf strError = "002" Then
                _ReturnToNTOResponseInfo.ErrorCode = "002"
                _ReturnToNTOResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            ElseIf strError = "100" Then
                _ReturnToNTOResponseInfo.ErrorCode = "100"
                ' Code 100 means the target stage is not in the PVT's list of allowed next stages.
                _ReturnToNTOResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Any other SQL error keeps the server's numeric error number as the code and its
                ' raw message, so the code can be any server number rather than one of the
                ' three-digit codes above.
                _ReturnToNTOResponseInfo.ErrorCode = sqlex.Number
                _ReturnToNTOResponseInfo.ErrorMessage = sqlex.Message
            End If
        Catch ex As Exception
            ' Errors that are not SQL errors, raised inside the Try, are reported as code 111 with
            ' the exception's own message.
            _ReturnToNTOResponseInfo.ErrorCode = "111"
            _ReturnToNTOResponseInfo.ErrorMessage = ex.Message

        Finally
            ' This only drops the local reference to the parameter array; the response field has
            ' already been written by one of the branches above.
            params = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends _AddHearingDateRequestInfo to GTKT_SP_AddHearingDate and reports into
    ''' _AddHearingDateResponseInfo, following the same code scheme as ReturnToNTO. This method has
    ''' no code 100 branch, so a 100 message here takes the generic path.
    ''' </summary>
    Public Sub AddHearingDate()
        Dim params(7) As SqlClient.SqlParameter

        params(0) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _AddHearingDateRequestInfo.intAttendantId

        params(1) = New SqlClient.SqlParameter("@intTicketID", SqlDbType.Int)
        params(1).Value = _AddHearingDateRequestInfo.intTicketID

        params(2) = New SqlClient.SqlParameter("@intStageID", SqlDbType.Int)
        params(2).Value = _AddHearingDateRequestInfo.intStageID

        params(3) = New SqlClient.SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(3).Value = _AddHearingDateRequestInfo.dtEventDateTime

        params(4) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        params(4).Value = _AddHearingDateRequestInfo.strNotes

        params(5) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL, as in the other actions.
        params(5).Value = IIf(_AddHearingDateRequestInfo.intReasonID = 0, Convert.DBNull, _AddHearingDateRequestInfo.intReasonID)

        params(6) = New SqlClient.SqlParameter("@nvCaseNumber", SqlDbType.NVarChar, 50)
        ' An empty case number is sent as NULL. A Nothing case number throws here, before the Try,
        ' just as the owner fields do in ReturnToNTO.
        params(6).Value = IIf(_AddHearingDateRequestInfo.nvCaseNumber.Equals(String.Empty), Convert.DBNull, _AddHearingDateRequestInfo.nvCaseNumber)

        params(7) = New SqlClient.SqlParameter("@dtHearingDate", SqlDbType.DateTime)

        ' dtHearingDate is nullable. When it has no value, NULL is sent explicitly, because an
        ' unset parameter value would not reach the procedure as NULL.
        If _AddHearingDateRequestInfo.dtHearingDate.HasValue Then
            params(7).Value = _AddHearingDateRequestInfo.dtHearingDate
        Else
            params(7).Value = DBNull.Value
        End If

        Try
            Dim strResult As String
            ' On success the scalar text becomes the message under code 000.
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddHearingDate]", params)
            _AddHearingDateResponseInfo.ErrorCode = "000"
            _AddHearingDateResponseInfo.ErrorMessage = strResult
        Catch sqlex As SqlException
            Dim strError As String
            strError = sqlex.Message
            If strError = "001" Then
                _AddHearingDateResponseInfo.ErrorCode = "001"
                ' Here 001 means the PVT was cancelled by someone else meanwhile, which differs
                ' from ReturnToNTO, where 001 reads as a state change.
                _AddHearingDateResponseInfo.ErrorMessage = "This PVT has been cancelled by another user, while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf strError = "002" Then
                _AddHearingDateResponseInfo.ErrorCode = "002"
                _AddHearingDateResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            Else
                ' Unrecognised SQL errors pass through with the server's error number and message.
                _AddHearingDateResponseInfo.ErrorCode = sqlex.Number
                _AddHearingDateResponseInfo.ErrorMessage = sqlex.Message
            End If
        Catch ex As Exception
            ' Errors that are not SQL errors are reported as code 111.
            _AddHearingDateResponseInfo.ErrorCode = "111"
            _AddHearingDateResponseInfo.ErrorMessage = ex.Message

        Finally

            params = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Sends _MarkAppealWithdrawnRequestInfo to GTKT_SP_MarkAppealWithdrawn and reports into
    ''' _MarkAppealWithdrawnResponseInfo. It returns True only when the procedure completes without
    ''' an exception. On every failure path the function value is never assigned, so it returns the
    ''' Boolean default, False.
    ''' </summary>
    Public Function MarkAppealWithdrawn() As Boolean
        Dim params() As SqlClient.SqlParameter
        ' ReDim to bound 5 gives six slots, 0 to 5, matching the six parameters below.
        ReDim params(5)
        ' The parameter order differs from the other methods, and the names use different casing
        ' such as @intTicketId. Binding is by name, so only the names must match the procedure's
        ' declared parameters.
        params(0) = New SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        params(0).Value = _MarkAppealWithdrawnRequestInfo.intTicketID

        params(1) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        params(1).Value = _MarkAppealWithdrawnRequestInfo.intAttendantID

        params(2) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        params(2).Value = _MarkAppealWithdrawnRequestInfo.strNotes

        params(3) = New SqlClient.SqlParameter("@intReasonId", SqlDbType.Int)
        ' DBNull.Value is the same value as Convert.DBNull used elsewhere, so a reason ID of 0 is
        ' sent as NULL here too.
        params(3).Value = IIf(_MarkAppealWithdrawnRequestInfo.intReasonID = 0, DBNull.Value, _MarkAppealWithdrawnRequestInfo.intReasonID)

        params(4) = New SqlClient.SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(4).Value = _MarkAppealWithdrawnRequestInfo.dtEventDateTime

        params(5) = New SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        params(5).Value = _MarkAppealWithdrawnRequestInfo.intStageID

        Try
            Dim strResult As String
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkAppealWithdrawn]", params)
            _MarkAppealWithdrawnResponseInfo.ErrorCode = "000"
            _MarkAppealWithdrawnResponseInfo.ErrorMessage = strResult
            ' Success is the only path that sets the return value to True.
            MarkAppealWithdrawn = True
        Catch sqlex As SqlException
            Dim strError As String
            strError = sqlex.Message
            If strError = "001" Then
                _MarkAppealWithdrawnResponseInfo.ErrorCode = "001"
                _MarkAppealWithdrawnResponseInfo.ErrorMessage = "This PVT has been cancelled by another user, while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf strError = "002" Then
                _MarkAppealWithdrawnResponseInfo.ErrorCode = "002"
                ' In this method 002 has its own wording about the PVT being moved to another
                ' state, unlike the shared text used by the other actions.
                _MarkAppealWithdrawnResponseInfo.ErrorMessage = "This PVT has been moved to another state by another user while you were setting up this action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf strError = "100" Then
                _MarkAppealWithdrawnResponseInfo.ErrorCode = "100"
                _MarkAppealWithdrawnResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Other SQL errors keep the server's number and message, and the function returns
                ' False.
                _MarkAppealWithdrawnResponseInfo.ErrorCode = sqlex.Number
                _MarkAppealWithdrawnResponseInfo.ErrorMessage = sqlex.Message
            End If
        Catch ex As Exception
            ' Errors that are not SQL errors give code 111, and the function returns False.
            _MarkAppealWithdrawnResponseInfo.ErrorCode = "111"
            _MarkAppealWithdrawnResponseInfo.ErrorMessage = ex.Message

        Finally

            ' This only clears the local array reference and does not affect the returned Boolean.
            params = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Sends _MarkStatDecAcceptedRequestInfo to GTKT_SP_MarkStatDecAccepted and reports into
    ''' _MarkStatDecAcceptedResponseInfo. It takes six parameters and has no owner or date fields
    ''' beyond the event time.
    ''' </summary>
    Public Sub MarkStatDecAccepted()
        Dim params() As SqlClient.SqlParameter
        ReDim params(5)
        params(0) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _MarkStatDecAcceptedRequestInfo.intAttendantId

        params(1) = New SqlClient.SqlParameter("@intTicketID", SqlDbType.Int)
        params(1).Value = _MarkStatDecAcceptedRequestInfo.intTicketID

        params(2) = New SqlClient.SqlParameter("@intStageID", SqlDbType.Int)
        params(2).Value = _MarkStatDecAcceptedRequestInfo.intStageID

        params(3) = New SqlClient.SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(3).Value = _MarkStatDecAcceptedRequestInfo.dtEventDateTime

        params(4) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        params(4).Value = _MarkStatDecAcceptedRequestInfo.strNotes

        params(5) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL.
        params(5).Value = IIf(_MarkStatDecAcceptedRequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatDecAcceptedRequestInfo.intReasonID)


        Try
            Dim strResult As String
            ' On success the procedure's scalar text is stored with code 000.
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatDecAccepted]", params)
            _MarkStatDecAcceptedResponseInfo.ErrorCode = "000"
            _MarkStatDecAcceptedResponseInfo.ErrorMessage = strResult
        Catch sqlex As SqlException
            Dim strError As String
            strError = sqlex.Message
            ' The branches test 100 before 002, but each test is an exact string match, so the
            ' order does not change which branch runs.
            If strError = "001" Then
                _MarkStatDecAcceptedResponseInfo.ErrorCode = "001"
                _MarkStatDecAcceptedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf strError = "100" Then
                _MarkStatDecAcceptedResponseInfo.ErrorCode = "100"
                _MarkStatDecAcceptedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            ElseIf strError = "002" Then
                _MarkStatDecAcceptedResponseInfo.ErrorCode = "002"
                _MarkStatDecAcceptedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            Else
                ' Unrecognised SQL errors keep the server's error number and message.
                _MarkStatDecAcceptedResponseInfo.ErrorCode = sqlex.Number
                _MarkStatDecAcceptedResponseInfo.ErrorMessage = sqlex.Message
            End If
        Catch ex As Exception
            ' Errors that are not SQL errors are reported as code 111.
            _MarkStatDecAcceptedResponseInfo.ErrorCode = "111"
            _MarkStatDecAcceptedResponseInfo.ErrorMessage = ex.Message

        Finally
            params = Nothing

        End Try
    End Sub


    ''' <summary>
    ''' Sends _MarkStatDecRejectedRequestInfo to GTKT_SP_MarkStatDecRejected and reports into
    ''' _MarkStatDecRejectedResponseInfo. It mirrors MarkStatDecAccepted parameter for parameter,
    ''' and only the procedure and the request/response fields differ.
    ''' </summary>
    Public Sub MarkStatDecRejected()
        Dim params() As SqlClient.SqlParameter
        ReDim params(5)
        params(0) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _MarkStatDecRejectedRequestInfo.intAttendantId

        params(1) = New SqlClient.SqlParameter("@intTicketID", SqlDbType.Int)
        params(1).Value = _MarkStatDecRejectedRequestInfo.intTicketID

        params(2) = New SqlClient.SqlParameter("@intStageID", SqlDbType.Int)
        params(2).Value = _MarkStatDecRejectedRequestInfo.intStageID

        params(3) = New SqlClient.SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(3).Value = _MarkStatDecRejectedRequestInfo.dtEventDateTime

        params(4) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        params(4).Value = _MarkStatDecRejectedRequestInfo.strNotes

        params(5) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL.
        params(5).Value = IIf(_MarkStatDecRejectedRequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatDecRejectedRequestInfo.intReasonID)

        Try
            Dim strResult As String
            ' The scalar result becomes the success message under code 000.
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatDecRejected]", params)
            _MarkStatDecRejectedResponseInfo.ErrorCode = "000"
            _MarkStatDecRejectedResponseInfo.ErrorMessage = strResult
        Catch sqlex As SqlException
            Dim strError As String
            strError = sqlex.Message
            If strError = "001" Then
                _MarkStatDecRejectedResponseInfo.ErrorCode = "001"
                _MarkStatDecRejectedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf strError = "100" Then
                _MarkStatDecRejectedResponseInfo.ErrorCode = "100"
                _MarkStatDecRejectedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            ElseIf strError = "002" Then
                _MarkStatDecRejectedResponseInfo.ErrorCode = "002"
                _MarkStatDecRejectedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            Else
                ' Unrecognised SQL errors keep the server's number and raw message.
                _MarkStatDecRejectedResponseInfo.ErrorCode = sqlex.Number
                _MarkStatDecRejectedResponseInfo.ErrorMessage = sqlex.Message
            End If
        Catch ex As Exception
            ' Errors that are not SQL errors become code 111.
            _MarkStatDecRejectedResponseInfo.ErrorCode = "111"
            _MarkStatDecRejectedResponseInfo.ErrorMessage = ex.Message

        Finally

            params = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends _MarkStatDecOOTAcceptedRequestInfo to GTKT_SP_MarkStatDecOOTAccepted and reports into
    ''' _MarkStatDecOOTAcceptedResponseInfo. It uses the same six parameters and the same 001, 100
    ''' and 002 mapping as the other StatDec actions.
    ''' </summary>
    Public Sub MarkStatDecOOTAccepted()
        Dim params() As SqlClient.SqlParameter
        ReDim params(5)
        params(0) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _MarkStatDecOOTAcceptedRequestInfo.intAttendantId

        params(1) = New SqlClient.SqlParameter("@intTicketID", SqlDbType.Int)
        params(1).Value = _MarkStatDecOOTAcceptedRequestInfo.intTicketID

        params(2) = New SqlClient.SqlParameter("@intStageID", SqlDbType.Int)
        params(2).Value = _MarkStatDecOOTAcceptedRequestInfo.intStageID

        params(3) = New SqlClient.SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(3).Value = _MarkStatDecOOTAcceptedRequestInfo.dtEventDateTime

        params(4) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        params(4).Value = _MarkStatDecOOTAcceptedRequestInfo.strNotes

        params(5) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL.
        params(5).Value = IIf(_MarkStatDecOOTAcceptedRequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatDecOOTAcceptedRequestInfo.intReasonID)


        Try
            Dim strResult As String
            ' A successful call stores the procedure's scalar text under code 000.
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatDecOOTAccepted]", params)
            _MarkStatDecOOTAcceptedResponseInfo.ErrorCode = "000"
            _MarkStatDecOOTAcceptedResponseInfo.ErrorMessage = strResult
        Catch sqlex As SqlException
            Dim strError As String
            strError = sqlex.Message
            If strError = "001" Then
                _MarkStatDecOOTAcceptedResponseInfo.ErrorCode = "001"
                _MarkStatDecOOTAcceptedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf strError = "100" Then
                _MarkStatDecOOTAcceptedResponseInfo.ErrorCode = "100"
                _MarkStatDecOOTAcceptedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            ElseIf strError = "002" Then
                _MarkStatDecOOTAcceptedResponseInfo.ErrorCode = "002"
                _MarkStatDecOOTAcceptedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            Else
                ' Unrecognised SQL errors keep the server's number and message.
                _MarkStatDecOOTAcceptedResponseInfo.ErrorCode = sqlex.Number
                _MarkStatDecOOTAcceptedResponseInfo.ErrorMessage = sqlex.Message
            End If
        Catch ex As Exception
            ' Errors that are not SQL errors are reported as code 111.
            _MarkStatDecOOTAcceptedResponseInfo.ErrorCode = "111"
            _MarkStatDecOOTAcceptedResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Clearing the local array is the last step, and the response field already holds the
            ' outcome.
            params = Nothing
        End Try
    End Sub

#End Region

 
End Class
End Namespace
