' Records an outgoing notice letter (acceptance or rejection) for a ticket by running a stored
' procedure and storing the outcome on the business object. Each method reads its own request
' object, turns it into 25 SqlParameters and calls DAL.SqlHelper.ExecuteScalar with
' BO_Common.strConnStr. It then writes an error code and message to the matching response object.
' A caller fills the request first, calls the method, then reads the response; the methods return
' nothing themselves. Any exception raised while the parameters are built happens outside the Try
' block, so it goes straight to the caller and leaves the response untouched.
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Web.HttpContext


Namespace BO
Partial Public Class BO_TicketTMA2004
    Implements IDisposable

    ''' <summary>
    ''' Sends the acceptance letter request to GTKT_SP_NoticeOfAcceptanceLetterOutTMA2004. Each
    ''' value comes from the NoticeOfAcceptanceLetterOutTMA2004RequestInfo member. The result always
    ''' lands in _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo: "000" plus the scalar result on
    ''' success, "001" plus a fixed message when the ticket state has moved on, the SQL error number
    ''' and message for other SQL errors, or "111" plus the message for any other exception.
    ''' </summary>
    Public Sub NoticeOfAcceptanceLetterOutTMA2004()
        Dim strError As String
        Dim SqlError As SqlClient.SqlException
        Dim Ex As Exception
        ' In VB the number in the declaration is the upper bound, so indices 0 to 24 give 25
        ' slots, one for each procedure argument filled below.
        Dim parameter(24) As SqlParameter

        ' The ticket ID goes as BigInt while the attendant, stage and reason IDs go as Int, so the
        ' ticket ID property must fit a 64-bit value.
        parameter(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        parameter(0).Value = NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intTicketID

        parameter(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        parameter(1).Value = NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intAttendantId

        parameter(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        parameter(2).Value = NoticeOfAcceptanceLetterOutTMA2004RequestInfo.dtEventDateTime

        parameter(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
        parameter(3).Value = NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intStageID

        parameter(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' An empty string becomes DBNull so the procedure receives NULL instead of ''. A Nothing
        ' value makes .Equals throw a NullReferenceException here, before the Try is entered. IIf
        ' evaluates both branches, so the property is read twice.
        parameter(4).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.ntxtEventNotes)


        parameter(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
        parameter(5).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.ntxtTicketCorrespodenceTextForMerge)

        ' Name, address lines, post code and signatory fields all follow the same rule:
        ' NVarChar(100), with an empty string sent as NULL.
        parameter(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
        parameter(6).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceName)


        parameter(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
        parameter(7).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr1)

        parameter(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
        parameter(8).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr2)

        parameter(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
        parameter(9).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr3)

        parameter(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
        parameter(10).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr4)

        parameter(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
        parameter(11).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondenceAddr5)

        parameter(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
        parameter(12).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvCorrespondencePostCode)

        parameter(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
        parameter(13).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvSignatoryName)

        parameter(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
        parameter(14).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvSignatoryTitle)


        parameter(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
        parameter(15).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvSignatoryPhoneNumber)

        parameter(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' Zero means "no reason". With intReasonID = 0 the parameter is NULL; with intReasonID = 7
        ' the value 7 is sent. The same zero-to-NULL rule covers AssignedTo and both MIME type IDs
        ' below.
        parameter(16).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intReasonID)

        parameter(17) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
        ' The event time is sent twice: once as a DateTime above and once here as text of up to 50
        ' characters, passed unchanged with no empty-to-NULL mapping.
        parameter(17).Value = NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvEventDateTime

        ' Passed straight through; bitAddress is not mapped to NULL.
        parameter(18) = New SqlParameter("@bit_Address", SqlDbType.Bit, 2)
        parameter(18).Value = NoticeOfAcceptanceLetterOutTMA2004RequestInfo.bitAddress

        parameter(19) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        parameter(19).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intAssignedTo = 0, Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intAssignedTo)

        parameter(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        parameter(20).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intStoredMIMEType = 0, Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intStoredMIMEType)

        parameter(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        parameter(21).Value = IIf(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intOutputMIMEType = 0, Convert.DBNull, NoticeOfAcceptanceLetterOutTMA2004RequestInfo.intOutputMIMEType)

        parameter(22) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        ' The stored document arrives as Base64 text. Nothing or an empty string sends NULL.
        ' Otherwise it is decoded to bytes, for example "QUJD" becomes the three bytes 65, 66, 67.
        ' Text that is not valid Base64 raises a FormatException here, outside the Try.
        If String.IsNullOrEmpty(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.VBStoredData) Then
            parameter(22).Value = Convert.DBNull
        Else
            parameter(22).Value = Convert.FromBase64String(NoticeOfAcceptanceLetterOutTMA2004RequestInfo.VBStoredData)
        End If

        ' The file name and letter content are passed unchanged, so an empty string reaches the
        ' procedure as '' and not NULL.
        parameter(23) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        parameter(23).Value = NoticeOfAcceptanceLetterOutTMA2004RequestInfo.nvOriginalFileName
        parameter(24) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
        parameter(24).Value = NoticeOfAcceptanceLetterOutTMA2004RequestInfo.ntxtLetterContent

        Try
            ' ExecuteScalar returns the first column of the first row the procedure produces. That
            ' value is put into strError and becomes the response message on success.
            strError = DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_NoticeOfAcceptanceLetterOutTMA2004]", parameter)
            ' "000" is the success code callers check for.
            _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorCode = "000"
            _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorMessage = strError
        Catch SqlError
            ' The procedure signals a concurrent state change by raising an error whose message
            ' text is exactly "001". The check compares the message, not SqlError.Number, and
            ' replaces it with a user-facing explanation.
            Dim Catch_MerthodErrorNumber As String = SqlError.Message
            If Catch_MerthodErrorNumber = "001" Then
                _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorCode = "001"
                _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
            Else
                ' Any other SQL failure passes through the server's error number and message text.
                _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorCode = SqlError.Number
                _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorMessage = SqlError.Message
            End If
        Catch Ex
            ' "111" marks a non-SQL failure during the call, such as a connection or conversion
            ' problem raised inside ExecuteScalar.
            _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorCode = "111"
            _NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorMessage = Ex.Message
        Finally
            ' Drops the local reference to the parameter array once the call has finished, on
            ' every path through the Try.
            parameter = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the acceptance method for rejection letters, calling
    ''' GTKT_SP_NoticeOfRejectionLetterOutTMA2004. It reads the field
    ''' _NoticeOfRejectionletterOutTMA2004RequestInfo directly and writes to
    ''' _NoticeOfRejectionletterOutTMA2004ResponseInfo. The response codes are the same: "000" on
    ''' success, "001" for a state change by another user, the SQL error number for other SQL
    ''' errors, and "111" for other exceptions.
    ''' </summary>
    Public Sub NoticeOfRejectionLetterOutTMA2004()
        Dim strError As String
        Dim SqlError As SqlClient.SqlException
        Dim Ex As Exception
        ' Same 25-slot array as the acceptance method, indices 0 to 24.
        Dim parameter(24) As SqlParameter

        parameter(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        parameter(0).Value = _NoticeOfRejectionletterOutTMA2004RequestInfo.intTicketID

        parameter(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        parameter(1).Value = _NoticeOfRejectionletterOutTMA2004RequestInfo.intAttendantId

        parameter(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        parameter(2).Value = _NoticeOfRejectionletterOutTMA2004RequestInfo.dtEventDateTime

        parameter(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
        parameter(3).Value = _NoticeOfRejectionletterOutTMA2004RequestInfo.intStageID

        parameter(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' As with acceptance, an empty string is sent as NULL, and a Nothing value throws before
        ' the Try, leaving the response unset.
        parameter(4).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.ntxtEventNotes)

        parameter(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
        parameter(5).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.ntxtTicketCorrespodenceTextForMerge)

        parameter(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
        ' Correspondence name, address lines, post code and signatory fields each use
        ' NVarChar(100) with empty mapped to NULL.
        parameter(6).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceName)


        parameter(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
        parameter(7).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr1)

        parameter(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
        parameter(8).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr2)

        parameter(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
        parameter(9).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr3)

        parameter(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
        parameter(10).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr4)

        parameter(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
        parameter(11).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondenceAddr5)

        parameter(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
        parameter(12).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvCorrespondencePostCode)

        parameter(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
        parameter(13).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvSignatoryName)

        parameter(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
        parameter(14).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvSignatoryTitle)


        parameter(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
        parameter(15).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.nvSignatoryPhoneNumber)

        parameter(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL, so a rejection with no selected reason reaches the
        ' procedure as NULL rather than 0. AssignedTo and the two MIME type IDs use the same rule.
        parameter(16).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.intReasonID)

        parameter(17) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
        ' The text form of the event time is passed unchanged alongside the DateTime value.
        parameter(17).Value = _NoticeOfRejectionletterOutTMA2004RequestInfo.nvEventDateTime

        parameter(18) = New SqlParameter("@bit_Address", SqlDbType.Bit, 2)
        parameter(18).Value = _NoticeOfRejectionletterOutTMA2004RequestInfo.bitAddress

        parameter(19) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        parameter(19).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.intAssignedTo = 0, Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.intAssignedTo)

        parameter(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        parameter(20).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.intStoredMIMEType = 0, Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.intStoredMIMEType)

        parameter(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        parameter(21).Value = IIf(_NoticeOfRejectionletterOutTMA2004RequestInfo.intOutputMIMEType = 0, Convert.DBNull, _NoticeOfRejectionletterOutTMA2004RequestInfo.intOutputMIMEType)

        ' The file name sits at index 22 here and the stored data at 23, the reverse of the
        ' acceptance method. Each is built with its own named SqlParameter.
        parameter(22) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        parameter(22).Value = _NoticeOfRejectionletterOutTMA2004RequestInfo.nvOriginalFileName

        parameter(23) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        ' Nothing or empty Base64 text sends NULL. Otherwise the decoded bytes are sent, and
        ' invalid Base64 throws a FormatException before the Try.
        If String.IsNullOrEmpty(_NoticeOfRejectionletterOutTMA2004RequestInfo.VBStoredData) Then
            parameter(23).Value = Convert.DBNull
        Else
            parameter(23).Value = Convert.FromBase64String(_NoticeOfRejectionletterOutTMA2004RequestInfo.VBStoredData)
        End If
        parameter(24) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
        parameter(24).Value = _NoticeOfRejectionletterOutTMA2004RequestInfo.ntxtLetterContent

        Try
            ' The procedure's single scalar result becomes the success message.
            strError = DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_NoticeOfRejectionLetterOutTMA2004]", parameter)
            _NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorCode = "000"
            _NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorMessage = strError
        Catch SqlError
            Dim Catch_MerthodErrorNumber As String = SqlError.Message
            ' A raised error whose message is "001" is treated as the ticket having been moved
            ' into another state by a different user.
            If Catch_MerthodErrorNumber = "001" Then
                _NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorCode = "001"
                _NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
            Else
                _NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorCode = SqlError.Number
                _NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorMessage = SqlError.Message
            End If
        Catch Ex
            ' "111" separates general exceptions from SQL errors, which carry the server error
            ' number instead.
            _NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorCode = "111"
            _NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorMessage = Ex.Message
        Finally
            ' Runs after success and after either catch, releasing the array reference.
            parameter = Nothing
        End Try
    End Sub

End Class
End Namespace
