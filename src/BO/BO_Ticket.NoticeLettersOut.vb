' Records an outgoing letter on a ticket, for either a rejection notice or an acceptance notice,
' and reports the outcome without throwing from the database step. Each public method reads a
' request-info object held in BO_Ticket state and turns its values into 25 stored procedure
' parameters. It runs the procedure through SqlHelper.ExecuteScalar and writes ErrorCode and
' ErrorMessage into the matching response-info object. Callers must fill the request object before
' the call and read the response object afterwards, because neither method takes arguments or
' returns a value. Both methods follow the same steps and differ only in which request/response
' pair and which procedure they use.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Data.SqlTypes
Imports System.Web

Namespace BO
Partial Public Class BO_Ticket : Implements IDisposable

    ''' <summary>
    ''' Works on _NoticeOfRejectionletterOutRequestInfo and _NoticeOfRejectionletterOutResponseInfo.
    ''' Outcomes are reported as codes. "000" means success, and ErrorMessage then holds the
    ''' procedure's scalar result. "001" means the ticket's state changed under the user. A SQL
    ''' error number is reported as text, and "111" covers any other failure during the call.
    ''' Exceptions raised while building parameters happen before the Try, so they reach the caller
    ''' instead.
    ''' </summary>
    Public Sub NoticeOfRejectionLetterOut()

        ' The VB array bound 24 gives 25 slots, numbered 0 to 24, and every slot is filled before
        ' the call. Adding a parameter means raising this bound as well as assigning the new slot.
        Dim parameters As SqlParameter() = New SqlParameter(24) {}

        parameters(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        parameters(0).Value = _NoticeOfRejectionletterOutRequestInfo.intTicketID

        parameters(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        parameters(1).Value = _NoticeOfRejectionletterOutRequestInfo.intAttendantId

        parameters(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        parameters(2).Value = _NoticeOfRejectionletterOutRequestInfo.dtEventDateTime

        parameters(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
        parameters(3).Value = _NoticeOfRejectionletterOutRequestInfo.intStageID

        parameters(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' Empty strings are sent as SQL NULL rather than as empty text. IIf returns Object and
        ' evaluates both branches. Equals is called on the field itself, so a field left as
        ' Nothing throws NullReferenceException here, outside the Try. The same applies to each
        ' string field mapped this way below.
        parameters(4).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.ntxtEventNotes)
        parameters(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
        parameters(5).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.ntxtTicketCorrespodenceTextForMerge)
        parameters(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
        parameters(6).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceName)
        parameters(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
        parameters(7).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr1)
        parameters(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
        parameters(8).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr2)
        parameters(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
        parameters(9).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr3)
        parameters(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
        parameters(10).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr4)
        parameters(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
        parameters(11).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvCorrespondenceAddr5)
        parameters(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
        parameters(12).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvCorrespondencePostCode)
        parameters(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
        parameters(13).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvSignatoryName)
        parameters(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
        parameters(14).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvSignatoryTitle)
        parameters(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
        parameters(15).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.nvSignatoryPhoneNumber)
        parameters(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' Zero is treated as "no reason" and sent as NULL. For example, intReasonID 0 becomes
        ' DBNull, while 7 is sent as 7.
        parameters(16).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.intReasonID = 0, Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.intReasonID)

        parameters(17) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
        ' Unlike the NVarChar fields above, this value has no empty-to-NULL mapping, so an empty
        ' string reaches the procedure as empty text.
        parameters(17).Value = _NoticeOfRejectionletterOutRequestInfo.nvEventDateTime

        parameters(18) = New SqlParameter("@bit_Address", SqlDbType.Bit, 2)
        parameters(18).Value = _NoticeOfRejectionletterOutRequestInfo.bitAddress

        parameters(19) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        ' Zero-to-NULL mapping is used for the assignee and for both MIME type ids, just as for
        ' the reason id.
        parameters(19).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.intAssignedTo = 0, Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.intAssignedTo)

        parameters(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        parameters(20).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.intStoredMIMEType)

        parameters(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        parameters(21).Value = IIf(_NoticeOfRejectionletterOutRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _NoticeOfRejectionletterOutRequestInfo.intOutputMIMEType)

        parameters(22) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        ' The original file name is passed exactly as held, without NULL mapping. The letter
        ' content below is handled the same way.
        parameters(22).Value = _NoticeOfRejectionletterOutRequestInfo.nvOriginalFileName

        parameters(23) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        ' VBStoredData holds the file bytes as Base64 text. Nothing or "" sends NULL. Otherwise
        ' the text is decoded, so "AQID" becomes the three bytes 1, 2, 3. Malformed Base64 throws
        ' FormatException here, before the Try, and reaches the caller.
        If String.IsNullOrEmpty(_NoticeOfRejectionletterOutRequestInfo.VBStoredData) Then
            parameters(23).Value = Convert.DBNull
        Else
            parameters(23).Value = Convert.FromBase64String(_NoticeOfRejectionletterOutRequestInfo.VBStoredData)
        End If

        parameters(24) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
        parameters(24).Value = _NoticeOfRejectionletterOutRequestInfo.ntxtLetterContent

        ' Only the database call and the writing of the response sit inside the Try. Every
        ' exception from that point on is caught, and its outcome is recorded in the response
        ' object.
        Try
            ' The scalar is converted implicitly to String. If the procedure returns no rows,
            ' _ResponseValue is Nothing. A DBNull result cannot convert to String, so it ends in
            ' the general handler with code "111".
            Dim _ResponseValue As String = (SqlHelper.ExecuteScalar(BO_Common.strConnStr, System.Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_NoticeOfRejectionLetterOut]", parameters))
            ' On success ErrorMessage does not describe an error. It carries whatever text the
            ' procedure returned as its scalar.
            _NoticeOfRejectionletterOutResponseInfo.ErrorCode = "000"
            _NoticeOfRejectionletterOutResponseInfo.ErrorMessage = _ResponseValue
        Catch ex As SqlException
            Dim sqlexp = (ex.Message)
            ' The procedure signals a concurrent state change by raising an error whose entire
            ' message is "001". The comparison is exact, so a message with extra text falls
            ' through to the generic SQL branch.
            If sqlexp = "001" Then
                _NoticeOfRejectionletterOutResponseInfo.ErrorCode = "001"
                _NoticeOfRejectionletterOutResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
            Else
                ' Other SQL errors expose the server error number as the code. For example, error
                ' 2627 yields ErrorCode "2627", with the server's message text alongside.
                _NoticeOfRejectionletterOutResponseInfo.ErrorCode = CStr(ex.Number)
                _NoticeOfRejectionletterOutResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Non-SQL failures during the call, such as a failed scalar conversion, are reduced to
            ' code "111" with the exception message.
            _NoticeOfRejectionletterOutResponseInfo.ErrorCode = "111"
            _NoticeOfRejectionletterOutResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Runs on every path and only clears this local reference.
            parameters = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Mirrors NoticeOfRejectionLetterOut step for step. It reads
    ''' _NoticeOfAcceptanceLetterOutRequestInfo, writes _NoticeOfAcceptanceLetterOutResponseInfo and
    ''' calls the acceptance procedure, using the same parameter names, the same NULL mapping and
    ''' the same error codes.
    ''' </summary>
    Public Sub NoticeOfAcceptanceLetterOut()

        ' This method also uses 25 slots, numbered 0 to 24. Each one is assigned below before the
        ' call.
        Dim parameters As SqlParameter() = New SqlParameter(24) {}

        parameters(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        parameters(0).Value = _NoticeOfAcceptanceLetterOutRequestInfo.intTicketID

        parameters(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        parameters(1).Value = _NoticeOfAcceptanceLetterOutRequestInfo.intAttendantId

        parameters(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        parameters(2).Value = _NoticeOfAcceptanceLetterOutRequestInfo.dtEventDateTime

        parameters(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
        parameters(3).Value = _NoticeOfAcceptanceLetterOutRequestInfo.intStageID

        parameters(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' Here too, empty strings become NULL, and a field left as Nothing throws before the Try
        ' is reached.
        parameters(4).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.ntxtEventNotes)
        parameters(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
        parameters(5).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.ntxtTicketCorrespodenceTextForMerge)
        parameters(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
        parameters(6).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceName)
        parameters(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
        parameters(7).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr1)
        parameters(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
        parameters(8).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr2)
        parameters(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
        parameters(9).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr3)
        parameters(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
        parameters(10).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr4)
        parameters(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
        parameters(11).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondenceAddr5)
        parameters(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
        parameters(12).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvCorrespondencePostCode)
        parameters(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
        parameters(13).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvSignatoryName)
        parameters(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
        parameters(14).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvSignatoryTitle)
        parameters(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
        parameters(15).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.nvSignatoryPhoneNumber)
        parameters(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' A reason id of 0 is sent as NULL, so an acceptance with no reason passes intReasonID 0.
        parameters(16).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.intReasonID = 0, Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.intReasonID)

        parameters(17) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
        parameters(17).Value = _NoticeOfAcceptanceLetterOutRequestInfo.nvEventDateTime

        parameters(18) = New SqlParameter("@bit_Address", SqlDbType.Bit, 2)
        parameters(18).Value = _NoticeOfAcceptanceLetterOutRequestInfo.bitAddress

        parameters(19) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        parameters(19).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.intAssignedTo = 0, Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.intAssignedTo)

        parameters(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        parameters(20).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.intStoredMIMEType)

        parameters(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        parameters(21).Value = IIf(_NoticeOfAcceptanceLetterOutRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _NoticeOfAcceptanceLetterOutRequestInfo.intOutputMIMEType)

        ' The stored data occupies slot 22 here and the original file name slot 23. That is the
        ' reverse of the rejection method's positions, while the parameter names are identical.
        parameters(22) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        ' Nothing or "" sends NULL. Any other value is decoded from Base64, and a malformed value
        ' throws FormatException outside the Try.
        If String.IsNullOrEmpty(_NoticeOfAcceptanceLetterOutRequestInfo.VBStoredData) Then
            parameters(22).Value = Convert.DBNull
        Else
            parameters(22).Value = Convert.FromBase64String(_NoticeOfAcceptanceLetterOutRequestInfo.VBStoredData)
        End If

        parameters(23) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        parameters(23).Value = _NoticeOfAcceptanceLetterOutRequestInfo.nvOriginalFileName

        parameters(24) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
        parameters(24).Value = _NoticeOfAcceptanceLetterOutRequestInfo.ntxtLetterContent

        Try
            ' The returned scalar becomes ErrorMessage on success. A DBNull result fails
            ' conversion and is reported as "111".
            Dim _ResponseValue As String = (SqlHelper.ExecuteScalar(BO_Common.strConnStr, System.Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_NoticeOfAcceptanceLetterOut]", parameters))
            _NoticeOfAcceptanceLetterOutResponseInfo.ErrorCode = "000"
            _NoticeOfAcceptanceLetterOutResponseInfo.ErrorMessage = _ResponseValue
        Catch ex As SqlException
            Dim sqlexp = (ex.Message)
            ' The same exact-match "001" message from the procedure marks a ticket whose state was
            ' changed by another user.
            If sqlexp = "001" Then
                _NoticeOfAcceptanceLetterOutResponseInfo.ErrorCode = "001"
                _NoticeOfAcceptanceLetterOutResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
            Else
                ' The SQL error number becomes the code as text, and the server message is kept
                ' unchanged.
                _NoticeOfAcceptanceLetterOutResponseInfo.ErrorCode = CStr(ex.Number)
                _NoticeOfAcceptanceLetterOutResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Any non-SQL exception from the call or from the response assignment is reported as
            ' "111".
            _NoticeOfAcceptanceLetterOutResponseInfo.ErrorCode = "111"
            _NoticeOfAcceptanceLetterOutResponseInfo.ErrorMessage = ex.Message
        Finally
            parameters = Nothing
        End Try
    End Sub

End Class
End Namespace
