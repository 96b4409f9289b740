' Two ticket operations each record an outgoing letter by copying a request-info object into a
' 25-entry SqlParameter array and running one stored procedure through SqlHelper.ExecuteScalar.
' One operation is for the rejection notice and one for the acceptance notice. Callers must fill
' the matching request-info object first and read the matching response-info object afterwards,
' because neither method takes arguments or returns a value. Both use the same conversion rules:
' empty text and zero ids become database nulls, and stored data arrives as a base64 string that
' is decoded to bytes. Failures inside the Try are not rethrown but are turned into ErrorCode and
' ErrorMessage on the response object.
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

#Region "Variables"
#End Region
#Region "_NoticeOfrejectionLetterOutInformalRepresentation"
    ''' <summary>
    ''' Reads only _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo and writes only
    ''' _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo. After a call, ErrorCode "000"
    ''' means the procedure ran, and ErrorMessage then holds its scalar result rather than an error
    ''' text.
    ''' </summary>
    Public Sub NoticeOfrejectionLetterOutInformalRepresentation()
        ' A VB array bound of 24 gives 25 slots, 0 through 24, so every index up to params(24)
        ' must be assigned. A slot left as Nothing would be handed to the helper as a missing
        ' parameter.
        Dim params() As SqlParameter = New SqlParameter(24) {}
        params(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        params(0).Value = _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intTicketID
        params(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        params(1).Value = _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intAttendantId
        params(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        params(2).Value = _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.dtEventDateTime
        params(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
        params(3).Value = _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intStageID
        params(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' Empty strings are sent as DBNull so the column stores NULL rather than ''. Equals is
        ' called on the field itself, so this and the other text fields checked this way must not
        ' be Nothing. IIf evaluates both branches before choosing, and its Object result is stored
        ' as the parameter value.
        params(4).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.ntxtEventNotes)
        params(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
        params(5).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.ntxtTicketCorrespodenceTextForMerge)
        params(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
        ' The name, five address lines, post code and signatory fields all follow the same
        ' empty-to-NULL rule. Each is declared as NVarChar(100), for example "" becomes NULL while
        ' "Flat 2" is sent unchanged.
        params(6).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceName)
        params(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
        params(7).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr1)
        params(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
        params(8).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr2)
        params(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
        params(9).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr3)
        params(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
        params(10).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr4)
        params(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
        params(11).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondenceAddr5)
        params(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
        params(12).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvCorrespondencePostCode)
        params(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
        params(13).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvSignatoryName)
        params(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
        params(14).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvSignatoryTitle)
        params(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
        params(15).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvSignatoryPhoneNumber)
        params(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' Zero is treated as "no reason chosen" and sent as NULL, so the procedure cannot tell a
        ' real id of 0 apart from an absent one. The same applies to AssignedTo and both MIME type
        ' ids below.
        params(16).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intReasonID = 0, Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intReasonID)
        params(17) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
        ' The event time is sent twice: as a DateTime in params(2) and here as text of up to 50
        ' characters, passed exactly as the caller formatted it with no empty check.
        params(17).Value = _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvEventDateTime
        params(18) = New SqlParameter("@bit_Address", SqlDbType.Bit, 2)
        ' bitAddress is passed without conversion, so whatever Boolean or bit-compatible value the
        ' request holds goes straight to the procedure.
        params(18).Value = _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.bitAddress
        params(19) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        params(19).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intAssignedTo = 0, Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intAssignedTo)
        params(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        params(20).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intStoredMIMEType)
        params(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        params(21).Value = IIf(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.intOutputMIMEType)
        params(22) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        ' Unlike the correspondence fields, the original file name is not converted on empty, so
        ' "" reaches the procedure as an empty string, not NULL.
        params(22).Value = _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.nvOriginalFileName
        params(23) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        ' IsNullOrEmpty covers both Nothing and "", so a request with no attachment sends NULL for
        ' the binary column.
        If String.IsNullOrEmpty(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.VBStoredData) Then
            params(23).Value = Convert.DBNull
        Else
            ' The base64 text is decoded to raw bytes, four characters giving three bytes before
            ' padding is removed. This runs before the Try block, so a FormatException from text
            ' that is not valid base64 reaches the caller instead of becoming an error code.
            params(23).Value = Convert.FromBase64String(_NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.VBStoredData)
        End If
        params(24) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
        ' Letter content is sent as given, with no empty-to-NULL conversion, unlike the event
        ' notes and merge text above.
        params(24).Value = _NoticeOfrejectionLetterOutInformalRepresentationRequestInfo.ntxtLetterContent

        Try
            ' ExecuteScalar returns the first column of the first row the procedure yields, and
            ' CType converts it to String. That value is kept as the result passed back in
            ' ErrorMessage.
            Dim strPVT As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_NoticeOfrejectionLetterOutInformalRepresentation]", params), String)
            ' "000" is the success code consumers look for. The message slot is reused to carry
            ' the procedure's returned value.
            _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorCode = "000"
            _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorMessage = strPVT
        Catch ex As SqlException

            ' The procedure signals that the ticket is no longer in a state that allows this
            ' letter by raising an error whose whole message text is exactly "001". Matching is on
            ' the message, not the error number, so any other wording falls through to Case Else.
            Select Case ex.Message
                Case "001"
                    _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorCode = "001"
                    ' The code "001" is paired with a fixed user-facing explanation that the
                    ' ticket was moved on by someone else, pointing the user to the ticket
                    ' history.
                    _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                Case Else
                    ' For other SQL errors the SQL Server error number becomes the code. For
                    ' example, a RAISERROR with free text has number 50000, giving ErrorCode
                    ' "50000" with the server's message alongside.
                    _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorCode = CStr(ex.Number)
                    _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            ' Any non-SQL exception inside the Try, such as a failed conversion of the scalar
            ' result, is reported with the fixed code "111" and the exception's own message.
            _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorCode = "111"
            _NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorMessage = ex.Message
        Finally
            ' The array is a local, so this only drops this method's reference to it; the response
            ' fields set above are unaffected.
            params = Nothing
        End Try
    End Sub
#End Region

#Region "_NoticeOfAcceptanceLetterOutInformal"
    ''' <summary>
    ''' Follows the same steps and error-code scheme as the rejection method, but reads
    ''' _NoticeOfAcceptanceLetterOutInformalRequestInfo, writes
    ''' _NoticeOfAcceptanceLetterOutInformalResponseInfo and calls the acceptance procedure. The two
    ''' methods share no state, so each request/response pair is used independently.
    ''' </summary>
    Public Sub NoticeOfAcceptanceLetterOutInformal()
        Dim params() As SqlParameter = New SqlParameter(24) {}
        params(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        params(0).Value = _NoticeOfAcceptanceLetterOutInformalRequestInfo.intTicketID
        params(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        params(1).Value = _NoticeOfAcceptanceLetterOutInformalRequestInfo.intAttendantId
        params(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        params(2).Value = _NoticeOfAcceptanceLetterOutInformalRequestInfo.dtEventDateTime
        params(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
        params(3).Value = _NoticeOfAcceptanceLetterOutInformalRequestInfo.intStageID
        params(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' Same empty-to-NULL rule as the rejection method. Equals is called on each text field, so
        ' these must be set to a string, even an empty one, before the call.
        params(4).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.ntxtEventNotes)
        params(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
        params(5).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.ntxtTicketCorrespodenceTextForMerge)
        params(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
        params(6).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceName)
        params(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
        params(7).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr1)
        params(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
        params(8).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr2)
        params(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
        params(9).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr3)
        params(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
        params(10).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr4)
        params(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
        params(11).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondenceAddr5)
        params(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
        params(12).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvCorrespondencePostCode)
        params(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
        params(13).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvSignatoryName)
        params(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
        params(14).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvSignatoryTitle)
        params(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
        params(15).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvSignatoryPhoneNumber)
        params(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' A zero reason id is sent as NULL here too. The same zero-to-NULL rule is applied to
        ' AssignedTo and the stored and output MIME type ids in the following slots.
        params(16).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.intReasonID = 0, Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.intReasonID)
        params(17) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
        params(17).Value = _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvEventDateTime
        params(18) = New SqlParameter("@bit_Address", SqlDbType.Bit, 2)
        params(18).Value = _NoticeOfAcceptanceLetterOutInformalRequestInfo.bitAddress
        params(19) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        params(19).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.intAssignedTo = 0, Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.intAssignedTo)
        params(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        params(20).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.intStoredMIMEType)
        params(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        params(21).Value = IIf(_NoticeOfAcceptanceLetterOutInformalRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _NoticeOfAcceptanceLetterOutInformalRequestInfo.intOutputMIMEType)
        ' Here the binary data sits at index 22 and the file name at 23, the reverse of the
        ' rejection method. Stored procedure parameters are matched by their @ names, so the array
        ' order does not change what the procedure receives.
        params(22) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        If String.IsNullOrEmpty(_NoticeOfAcceptanceLetterOutInformalRequestInfo.VBStoredData) Then
            params(22).Value = Convert.DBNull
        Else
            ' Decoding happens outside the Try block, so invalid base64 text raises a
            ' FormatException to the caller rather than setting ErrorCode "111".
            params(22).Value = Convert.FromBase64String(_NoticeOfAcceptanceLetterOutInformalRequestInfo.VBStoredData)
        End If
        params(23) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        params(23).Value = _NoticeOfAcceptanceLetterOutInformalRequestInfo.nvOriginalFileName
        params(24) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
        ' Letter content goes through unchanged, so an empty string is stored as empty text rather
        ' than NULL.
        params(24).Value = _NoticeOfAcceptanceLetterOutInformalRequestInfo.ntxtLetterContent

        Try
            ' On success the procedure's first returned value becomes the response ErrorMessage
            ' alongside code "000", exactly as in the rejection method.
            Dim strPVT As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_NoticeOfAcceptanceLetterOutInformalRepresentation]", params), String)
            _NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorCode = "000"
            _NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorMessage = strPVT
        Catch ex As SqlException

            ' The exact message "001" is the procedure's signal that the ticket's state no longer
            ' allows an acceptance letter. It is matched on text, not on the SQL error number.
            Select Case ex.Message
                Case "001"
                    _NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorCode = "001"
                    _NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                Case Else
                    ' Other SQL failures report the server's error number as the code and its
                    ' message unchanged.
                    _NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorCode = CStr(ex.Number)
                    _NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            ' Exceptions inside the Try that are not SqlException map to "111" with their own
            ' message, so callers must check ErrorCode rather than rely on an exception.
            _NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorCode = "111"
            _NoticeOfAcceptanceLetterOutInformalResponseInfo.ErrorMessage = ex.Message
        Finally
            params = Nothing
        End Try
    End Sub
#End Region

End Class
End Namespace
