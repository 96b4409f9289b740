' Records three ticket actions in a shared partial class: a statement-of-truth letter going out, a
' balance adjustment, and photo removal. Each Sub reads a request-info field that the caller must
' fill first, copies it into a fixed-size SqlParameter array and runs one stored procedure through
' SqlHelper with BO_Common.strConnStr. Nothing is returned; instead the matching response-info
' field gets ErrorCode and ErrorMessage, where "000" means success and ErrorMessage then holds the
' procedure's returned value rather than an error. SQL errors raised with a bare code as their
' message become fixed texts; other SQL errors carry the server error number.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Imports torriZa.DAL


Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable




#Region "   Statement Of Truth Phase"
    ''' <summary>
    ''' Sends every field of _StatementOfTruthLetterOutRequestInfo, including optional
    ''' correspondence address lines, signatory details and an optional stored file, to
    ''' GTKT_SP_StatementOfTruthLetterOut. The single scalar the procedure returns is stored as the
    ''' success message.
    ''' </summary>
    Public Sub StatementOfTruthLetterOut()

        ' The bound 29 gives 30 slots, indices 0 to 29, and every slot is filled below, so adding
        ' a parameter means raising this bound as well or the new index throws
        ' IndexOutOfRangeException.
        Dim params(29) As SqlParameter

        params(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        params(0).Value = _StatementOfTruthLetterOutRequestInfo.intTicketID

        params(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        params(1).Value = _StatementOfTruthLetterOutRequestInfo.intAttendantId

        params(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        params(2).Value = _StatementOfTruthLetterOutRequestInfo.dtEventDateTime

        params(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
        params(3).Value = _StatementOfTruthLetterOutRequestInfo.intStageID

        params(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' An empty string is sent as DBNull so the procedure receives NULL instead of ''. Equals
        ' is called on the value itself, so a field left as Nothing throws NullReferenceException,
        ' which the general catch turns into code "111"; callers must set these strings, using
        ' String.Empty for none.
        params(4).Value = IIf(_StatementOfTruthLetterOutRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.ntxtEventNotes)

        params(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
        params(5).Value = IIf(_StatementOfTruthLetterOutRequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.ntxtTicketCorrespodenceTextForMerge)

        params(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
        params(6).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvCorrespondenceName)

        params(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
        params(7).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr1)

        params(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
        params(8).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr2)

        params(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
        params(9).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr3)

        params(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
        params(10).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr4)

        params(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
        params(11).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvCorrespondenceAddr5)

        params(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
        params(12).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvCorrespondencePostCode)

        params(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
        params(13).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvSignatoryName)

        params(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
        params(14).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvSignatoryTitle)

        params(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
        params(15).Value = IIf(_StatementOfTruthLetterOutRequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.nvSignatoryPhoneNumber)

        params(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' Zero is treated as "no reason" and sent as NULL, so intReasonID = 0 gives DBNull while 7
        ' is passed as 7. The same zero-to-NULL rule applies to the assignee and both MIME type
        ' ids below.
        params(16).Value = IIf(_StatementOfTruthLetterOutRequestInfo.intReasonID = 0, Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.intReasonID)

        params(17) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
        params(17).Value = _StatementOfTruthLetterOutRequestInfo.nvEventDateTime

        params(18) = New SqlParameter("@bit_Address", SqlDbType.Bit, 2)
        params(18).Value = _StatementOfTruthLetterOutRequestInfo.bitAddress

        params(19) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        params(19).Value = IIf(_StatementOfTruthLetterOutRequestInfo.intAssignedTo = 0, Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.intAssignedTo)


        params(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
        params(20).Value = IIf(_StatementOfTruthLetterOutRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.intStoredMIMEType)

        params(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
        params(21).Value = IIf(_StatementOfTruthLetterOutRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _StatementOfTruthLetterOutRequestInfo.intOutputMIMEType)

        params(22) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
        ' IsNullOrEmpty accepts both Nothing and "" here, unlike the Equals checks above, so an
        ' absent file simply stores NULL.
        If String.IsNullOrEmpty(_StatementOfTruthLetterOutRequestInfo.VBStoredData) Then
            params(22).Value = System.Convert.DBNull
        Else
            ' The request carries the file as base64 text and the procedure gets raw bytes, so 8
            ' base64 characters become 6 bytes. Text that is not valid base64 throws
            ' FormatException, which ends in the general catch as code "111".
            params(22).Value = Convert.FromBase64String(_StatementOfTruthLetterOutRequestInfo.VBStoredData)
        End If

        params(23) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
        ' Passed without the empty-to-NULL mapping used for the address fields, so an empty file
        ' name reaches the procedure as an empty string.
        params(23).Value = _StatementOfTruthLetterOutRequestInfo.nvOriginalFileName

        params(24) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
        params(24).Value = _StatementOfTruthLetterOutRequestInfo.ntxtLetterContent

        'EventType & EventDesc
        params(25) = New SqlParameter("@int_EventDescID", SqlDbType.Int)
        params(25).Value = _StatementOfTruthLetterOutRequestInfo.intEventDescID

        params(26) = New SqlParameter("@int_EventTypeID", SqlDbType.Int)
        params(26).Value = _StatementOfTruthLetterOutRequestInfo.intEventTypeID

        params(27) = New SqlParameter("@nv_Status", SqlDbType.NVarChar, 20)
        params(27).Value = _StatementOfTruthLetterOutRequestInfo.nvStatus

        params(28) = New SqlParameter("@nv_DescCol", SqlDbType.NVarChar, 1000)
        params(28).Value = _StatementOfTruthLetterOutRequestInfo.nvDesc

        params(29) = New SqlParameter("@int_NextStageID", SqlDbType.Int)
        params(29).Value = _StatementOfTruthLetterOutRequestInfo.intNextStageID

        Try

            ' ExecuteScalar yields the first column of the first row, converted to String here.
            ' That value is handed back through ErrorMessage even though the call succeeded.
            Dim strEventID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_StatementOfTruthLetterOut]", params)
            _StatementOfTruthLetterOutResponseInfo.ErrorCode = "000"
            _StatementOfTruthLetterOutResponseInfo.ErrorMessage = strEventID


        Catch ex As SqlException
            Dim es As String = ex.Message
            ' The procedure reports a conflicting state change by raising an error whose whole
            ' message is "001". The comparison is exact, so any extra text in the message falls
            ' through to the generic branch below.
            If es = "001" Then
                _StatementOfTruthLetterOutResponseInfo.ErrorCode = "001"
                _StatementOfTruthLetterOutResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
            Else
                ' Any other SQL error exposes SQL Server's own error number as the code and the
                ' server text as the message.
                _StatementOfTruthLetterOutResponseInfo.ErrorCode = CStr(ex.Number)
                _StatementOfTruthLetterOutResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception

            ' Non-SQL failures, such as a Nothing string field or bad base64, are all reported
            ' with the fixed code "111".
            _StatementOfTruthLetterOutResponseInfo.ErrorCode = "111"
            _StatementOfTruthLetterOutResponseInfo.ErrorMessage = ex.Message


        Finally
            params = Nothing
        End Try
    End Sub
#End Region

#Region "Adjust Balance"

    ''' <summary>
    ''' Sends the amounts for a balance change to GTKT_SP_AdjustBalance and reads the outcome from a
    ''' returned DataSet instead of a scalar, because the procedure can return one or two result
    ''' sets.
    ''' </summary>
    Public Sub AdjustBalance()

        Dim params(18) As SqlParameter

        params(0) = New SqlParameter("@intTicketID", SqlDbType.BigInt)
        params(0).Value = _AdjustBalanceRequestInfo.intTicketID

        params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(1).Value = _AdjustBalanceRequestInfo.intAttendantId

        params(2) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(2).Value = _AdjustBalanceRequestInfo.dtEventDateTime

        params(3) = New SqlParameter("@intStageID", SqlDbType.Int)
        params(3).Value = _AdjustBalanceRequestInfo.intStageID


        ' The four money values are passed through unchanged. Any arithmetic between adjustment,
        ' additional amount, outstanding balance and paid-to-date is left to the procedure.
        params(4) = New SqlParameter("@monAdjustAmount", SqlDbType.Money)
        params(4).Value = _AdjustBalanceRequestInfo.monAdjustAmount

        params(5) = New SqlParameter("@monAdditionalAmount", SqlDbType.Money)
        params(5).Value = _AdjustBalanceRequestInfo.monAdditionalAmount

        params(6) = New SqlParameter("@monBalanceOutstanding", SqlDbType.Money)
        params(6).Value = _AdjustBalanceRequestInfo.monBalanceOutstanding

        params(7) = New SqlParameter("@monTotalPaidToDate", SqlDbType.Money)
        params(7).Value = _AdjustBalanceRequestInfo.monTotalPaidToDate

        params(8) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(8).Value = _AdjustBalanceRequestInfo.strNotes

        params(9) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Zero means "no reason" and becomes NULL, as in the letter method.
        params(9).Value = IIf(_AdjustBalanceRequestInfo.intReasonID = 0, Convert.DBNull, _AdjustBalanceRequestInfo.intReasonID)

        params(10) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        params(10).Value = _AdjustBalanceRequestInfo.nvStatus

        params(11) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
        params(11).Value = _AdjustBalanceRequestInfo.nvDesc

        'EventType & EventDesc
        params(12) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        params(12).Value = _AdjustBalanceRequestInfo.intEventDescID

        params(13) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        params(13).Value = _AdjustBalanceRequestInfo.intEventTypeID

        params(14) = New SqlParameter("@nvAdditionalEvent", SqlDbType.NVarChar, 10)
        params(14).Value = _AdjustBalanceRequestInfo.nvAdditionalEvent

        params(15) = New SqlParameter("@intNextStageID", SqlDbType.Int)
        params(15).Value = _AdjustBalanceRequestInfo.intNextStageID

        params(16) = New SqlParameter("@intSaveStageID", SqlDbType.Bit)
        ' The flag from bitSaveStageID is sent as a Bit value.
        params(16).Value = _AdjustBalanceRequestInfo.bitSaveStageID

        'add in for multi language wording 07/03/2017
        params(17) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        ' The locale id lets the procedure choose the language of the wording it stores or
        ' returns.
        params(17).Value = _AdjustBalanceRequestInfo.nvLocaleID

        Try

            Dim result As DataSet = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AdjustBalance]", params)
            ' ErrorCode is set to "000" before the result is read. If reading the result then
            ' throws, the general catch overwrites it with "111".
            _AdjustBalanceResponseInfo.ErrorCode = "000"

            ' With one table the message is its first cell; with two, the first table is skipped
            ' and the first cell of the second is used. Any other table count leaves ErrorMessage
            ' unchanged while ErrorCode stays "000". An empty table makes Rows(0) throw, which
            ' becomes code "111".
            If result.Tables.Count = 1 Then
                _AdjustBalanceResponseInfo.ErrorMessage = result.Tables(0).Rows(0).Item(0).ToString()
            ElseIf result.Tables.Count = 2 Then
                _AdjustBalanceResponseInfo.ErrorMessage = result.Tables(1).Rows(0).Item(0).ToString()
            End If

        Catch ex As SqlException
            Dim es As String = ex.Message
            ' Both "001" and "100" from the procedure map to the same short text
            ' "ActionNotPermitted", so only ErrorCode tells them apart. The letter method returns
            ' a full sentence for "001" instead.
            If es = "001" Then
                _AdjustBalanceResponseInfo.ErrorCode = "001"
                _AdjustBalanceResponseInfo.ErrorMessage = "ActionNotPermitted"
            ElseIf es = "100" Then
                _AdjustBalanceResponseInfo.ErrorCode = "100"
                _AdjustBalanceResponseInfo.ErrorMessage = "ActionNotPermitted"
            Else
                _AdjustBalanceResponseInfo.ErrorCode = CStr(ex.Number)
                _AdjustBalanceResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _AdjustBalanceResponseInfo.ErrorCode = "111"
            _AdjustBalanceResponseInfo.ErrorMessage = ex.Message
        Finally
            params = Nothing
        End Try
    End Sub

#End Region


#Region "Remove Photo"

    ''' <summary>
    ''' Sends the photo ids to remove, their count and the stage move to GTKT_SP_RemovePhoto, and
    ''' returns the procedure's scalar result as the success message.
    ''' </summary>
    Public Sub RemovePhoto()

        Dim params(16) As SqlParameter

        params(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        params(0).Value = _RemovephotoRequestInfo.intTicketID

        params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(1).Value = _RemovephotoRequestInfo.intAttendantID

        ' NVarChar parameters created without a size take their length from the value at execution
        ' time.
        params(2) = New SqlParameter("@strNotes", SqlDbType.NVarChar)
        params(2).Value = _RemovephotoRequestInfo.strNotes

        params(3) = New SqlParameter("@intReasonId", SqlDbType.Int)
        params(3).Value = IIf(_RemovephotoRequestInfo.intReasonID = 0, Convert.DBNull, _RemovephotoRequestInfo.intReasonID)

        params(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(4).Value = _RemovephotoRequestInfo.dtEventDateTime

        params(5) = New SqlParameter("@intStageId", SqlDbType.Int)
        params(5).Value = _RemovephotoRequestInfo.intStageId

        params(6) = New SqlParameter("@nvStatus", SqlDbType.NVarChar)
        params(6).Value = _RemovephotoRequestInfo.nvStatus

        params(7) = New SqlParameter("@nvDesc", SqlDbType.NVarChar)
        params(7).Value = _RemovephotoRequestInfo.nvDesc


        'EventType & EventDesc
        params(8) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        params(8).Value = _RemovephotoRequestInfo.intEventTypeID

        params(9) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        params(9).Value = _RemovephotoRequestInfo.intEventDescID

        ' The photo ids go as one text value, not as an integer, so the procedure receives the
        ' whole set in a single parameter.
        params(10) = New SqlParameter("@intAttachePhotoIDs", SqlDbType.NVarChar)
        params(10).Value = _RemovephotoRequestInfo.intAttachePhotoIDs

        params(11) = New SqlParameter("@PhotoCount", SqlDbType.BigInt)
        ' ImageCount is sent separately as @PhotoCount rather than being computed from the id
        ' text.
        params(11).Value = _RemovephotoRequestInfo.ImageCount

        params(12) = New SqlParameter("@intOperationID", SqlDbType.BigInt)
        params(12).Value = _RemovephotoRequestInfo.intOperationID

        params(13) = New SqlParameter("@intNextStageID", SqlDbType.BigInt)
        params(13).Value = _RemovephotoRequestInfo.intNextStageID

        params(14) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
        params(14).Value = _RemovephotoRequestInfo.bitSaveStageID

        'add in for multi language wording 07/03/2017
        params(15) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        params(15).Value = _RemovephotoRequestInfo.nvLocaleID

        ' Unlike the two methods above, there is no general Exception catch, so non-SQL failures
        ' propagate to the caller and the response fields are not written.
        Try

            ' As in the letter method, the first column of the first returned row is converted to
            ' String and reported as the message.
            Dim EventID As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RemovePhoto]", params)

            Me.RemovePhotoResponseInfo.ErrorCode = "000"
            Me.RemovePhotoResponseInfo.ErrorMessage = EventID

        Catch ex As SqlException
            Dim es As String = ex.Message
            ' Codes "001" and "002" both produce the message "WSFinishStateMovedState", so callers
            ' must read ErrorCode to tell the two cases apart.
            If es = "001" Then
                _RemovePhotoResponseInfo.ErrorCode = "001"
                _RemovePhotoResponseInfo.ErrorMessage = "WSFinishStateMovedState"
            ElseIf es = "002" Then
                _RemovePhotoResponseInfo.ErrorCode = "002"
                _RemovePhotoResponseInfo.ErrorMessage = "WSFinishStateMovedState"
            Else
                ' Unrecognised SQL errors carry SQL Server's error number and message, as in the
                ' other two methods.
                _RemovePhotoResponseInfo.ErrorCode = CStr(ex.Number)
                _RemovePhotoResponseInfo.ErrorMessage = ex.Message
            End If

        Finally
            params = Nothing
        End Try
    End Sub
#End Region


End Class
End Namespace
