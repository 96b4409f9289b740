' Two methods on this partial ticket class send a ticket action to a SQL Server stored procedure
' and turn the outcome into a response object. Each reads its inputs from a request-info field set
' elsewhere on the class. It builds a SqlParameter array, runs it through SqlHelper.ExecuteScalar
' on BO_Common.strConnStr, and writes an ErrorCode/ErrorMessage pair to the matching response-info
' field. Database failures are caught and reported through that pair, so callers must read the
' response field after the call. Parameter building sits outside the Try blocks, so exceptions
' raised while reading the request reach the caller directly.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Data
Namespace BO
    Partial Public Class BO_Ticket : Implements IDisposable


#Region "Variables"

#End Region


#Region "GTKT_SP_FinishState"
        ''' <summary>
        ''' Finishes the ticket's current state through GTKT_SP_FinishState and fills
        ''' _FinishStateResponseInfo. _FinishStateRequestInfo must be set before the call. On
        ''' success ErrorCode is "000" and ErrorMessage holds the procedure's scalar result.
        ''' </summary>
        Public Sub FinishState()
            Const METHOD_NAME As String = "FinishState"
            Dim args(10) As SqlParameter

            args(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            args(0).Value = _FinishStateRequestInfo.intAttendantId

            args(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            args(1).Value = _FinishStateRequestInfo.intTicketID

            args(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
            ' A zero id is sent as NULL so the procedure sees no assignee. For example, 0 becomes
            ' DBNull and 7 is passed as 7.
            args(2).Value = IIf(_FinishStateRequestInfo.intUserAssignedTo = 0, DBNull.Value, _FinishStateRequestInfo.intUserAssignedTo)

            args(3) = New SqlParameter("@intStageID", SqlDbType.Int)
            args(3).Value = _FinishStateRequestInfo.intStageID

            args(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            args(4).Value = _FinishStateRequestInfo.dtEventDateTime

            args(5) = New SqlParameter("@dtNextStageDate", SqlDbType.DateTime)
            args(5).Value = _FinishStateRequestInfo.dtNextStageDate

            args(6) = New SqlParameter("@dtCurrentDate", SqlDbType.DateTime)
            args(6).Value = _FinishStateRequestInfo.dtCurrentDate

            args(7) = New SqlParameter("@strNotes", SqlDbType.NText)
            args(7).Value = _FinishStateRequestInfo.strNotes

            args(8) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' The same zero-to-NULL rule applies to the reason id.
            args(8).Value = IIf(_FinishStateRequestInfo.intReasonID = 0, Convert.DBNull, _FinishStateRequestInfo.intReasonID)

            args(9) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            args(9).Value = _FinishStateRequestInfo.nvLocaleID

            Try

                ' CStr throws InvalidCastException if the scalar is DBNull. That exception lands
                ' in the general Catch below and yields code "111".
                Dim str As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_FinishState]", args))
                _FinishStateResponseInfo.ErrorCode = "000"
                _FinishStateResponseInfo.ErrorMessage = str
            Catch ex As SqlException
                ' The procedure reports business failures by raising an error whose whole message
                ' text is the code. The match is exact, so a message with any extra text falls
                ' through to the Else branch.
                Dim str As String = ex.Message
                If str = "001" Then
                    _FinishStateResponseInfo.ErrorCode = "001"
                    ' The messages in these branches are short keys rather than display text.
                    _FinishStateResponseInfo.ErrorMessage = "PCNCancelled"
                ElseIf str = "002" Then
                    _FinishStateResponseInfo.ErrorCode = "002"
                    _FinishStateResponseInfo.ErrorMessage = "WSFinishStateMovedState"
                ElseIf str = "003" Then
                    _FinishStateResponseInfo.ErrorCode = "003"
                    _FinishStateResponseInfo.ErrorMessage = "WSFinishStateNotPermitted"
                Else
                    ' Unrecognised SQL errors keep the server's error number as the code. For
                    ' example, error 547 becomes "547" and the raw message is kept.
                    _FinishStateResponseInfo.ErrorCode = CStr(ex.Number)
                    _FinishStateResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                ' Any non-SQL failure during the call, including the cast above, is reported as
                ' "111".
                _FinishStateResponseInfo.ErrorCode = "111"
                _FinishStateResponseInfo.ErrorMessage = ex.Message
            Finally
                ' This clears only the local reference; the parameter objects themselves are not
                ' disposed here.
                args = Nothing
            End Try
        End Sub
#End Region

#Region "GTKT_SP_WordLetterOut"
        ''' <summary>
        ''' Records an outgoing letter event on a ticket through GTKT_SP_WordLetterOut and fills
        ''' _WordLetterOutResponseInfo. It can carry correspondence address lines, a stored document
        ''' and stage-change flags. _WordLetterOutRequestInfo must be set first.
        ''' </summary>
        Public Sub WordLetterOut()
            Const METHOD_NAME As String = "WordLetterOut"
            ' In VB the array bound is the upper index, so this gives 34 slots, 0 through 33, and
            ' each is filled below.
            Dim args(33) As SqlParameter

            ' The ticket id is sent as BigInt here, while FinishState sends it as Int.
            args(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            args(0).Value = _WordLetterOutRequestInfo.intTicketID

            args(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            args(1).Value = _WordLetterOutRequestInfo.intAttendantId

            args(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            args(2).Value = _WordLetterOutRequestInfo.dtEventDateTime

            args(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
            args(3).Value = _WordLetterOutRequestInfo.intStageID

            args(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
            ' Empty strings are sent as NULL. Calling Equals on a string that is Nothing throws
            ' NullReferenceException, so every text field tested this way must be non-Nothing.
            ' Because this runs before the Try, that exception reaches the caller.
            args(4).Value = IIf(_WordLetterOutRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.ntxtEventNotes)

            args(5) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
            args(5).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceName)

            args(6) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
            args(6).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr1)

            args(7) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
            args(7).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr2)

            args(8) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
            args(8).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr3)

            args(9) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
            args(9).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr4)

            args(10) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
            args(10).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondenceAddr5)

            args(11) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
            args(11).Value = IIf(_WordLetterOutRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _WordLetterOutRequestInfo.nvCorrespondencePostCode)

            args(12) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
            args(12).Value = IIf(_WordLetterOutRequestInfo.intReasonID = 0, Convert.DBNull, _WordLetterOutRequestInfo.intReasonID)

            args(13) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
            args(13).Value = IIf(_WordLetterOutRequestInfo.intAssignedTo = 0, Convert.DBNull, _WordLetterOutRequestInfo.intAssignedTo)

            args(14) = New SqlParameter("@intOperationID", SqlDbType.Int)
            args(14).Value = _WordLetterOutRequestInfo.intOperationID

            args(15) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
            args(15).Value = _WordLetterOutRequestInfo.nvEventDateTime

            args(16) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
            ' A MIME type id of 0 means none and is sent as NULL, for both the stored type and the
            ' output type.
            args(16).Value = IIf(_WordLetterOutRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _WordLetterOutRequestInfo.intStoredMIMEType)

            args(17) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
            args(17).Value = IIf(_WordLetterOutRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _WordLetterOutRequestInfo.intOutputMIMEType)

            args(18) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
            args(18).Value = _WordLetterOutRequestInfo.nvOriginalFileName

            args(19) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
            ' The document arrives as base64 text and is decoded to bytes here. Nothing or an
            ' empty string sends NULL. Invalid base64 makes FromBase64String throw
            ' FormatException, which is outside the Try and reaches the caller.
            If String.IsNullOrEmpty(_WordLetterOutRequestInfo.VBStoredData) Then
                args(19).Value = Convert.DBNull
            Else
                args(19).Value = Convert.FromBase64String(_WordLetterOutRequestInfo.VBStoredData)
            End If


            args(20) = New SqlParameter("@bit_Address", SqlDbType.Bit)
            args(20).Value = _WordLetterOutRequestInfo.bitAddress

            args(21) = New SqlParameter("@nv_StatusType", SqlDbType.NVarChar, 50)
            args(21).Value = _WordLetterOutRequestInfo.nvStatusType

            args(22) = New SqlParameter("@nv_DescCol", SqlDbType.NVarChar, 50)
            args(22).Value = _WordLetterOutRequestInfo.nvDescCol

            args(23) = New SqlParameter("@bit_Payment", SqlDbType.Bit)
            args(23).Value = _WordLetterOutRequestInfo.bitPayment

            args(24) = New SqlParameter("@int_EventTypeID", SqlDbType.Int)
            args(24).Value = _WordLetterOutRequestInfo.intEventTypeID

            args(25) = New SqlParameter("@int_EventDescID", SqlDbType.Int)
            args(25).Value = _WordLetterOutRequestInfo.intEventDescID

            args(26) = New SqlParameter("@int_NextStage", SqlDbType.Int)
            args(26).Value = _WordLetterOutRequestInfo.intNextStage

            args(27) = New SqlParameter("@bit_SaveStage", SqlDbType.Bit)
            args(27).Value = _WordLetterOutRequestInfo.bitSaveStage

            args(28) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            args(28).Value = _WordLetterOutRequestInfo.nvOperation

            args(29) = New SqlParameter("@bitAdjustedCharge", SqlDbType.Bit)
            args(29).Value = _WordLetterOutRequestInfo.bitAdjustedCharges

            args(30) = New SqlParameter("@nv_MessageID", SqlDbType.NVarChar, 100)
            args(30).Value = _WordLetterOutRequestInfo.nvMessageID

            args(31) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 20)
            args(31).Value = _WordLetterOutRequestInfo.nvLocaleID

            args(32) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
            args(32).Value = _WordLetterOutRequestInfo.intOrganisationID

            args(33) = New SqlParameter("@nv_CorrespondenceCountry", SqlDbType.NVarChar, 100)
            ' Unlike the address lines above, the country is passed as is, so an empty value
            ' reaches the procedure as an empty string rather than NULL.
            args(33).Value = _WordLetterOutRequestInfo.nvCorrespondenceCountry

            Try

                ' Success handling matches FinishState: "000" with the scalar result as the
                ' message.
                Dim str As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_WordLetterOut]", args))
                _WordLetterOutResponseInfo.ErrorCode = "000"
                _WordLetterOutResponseInfo.ErrorMessage = str
            Catch ex As SqlException
                ' Error messages are split on the pipe character because code "002" carries extra
                ' text after it. For example, "002|ABC" splits into {"002", "ABC"}, and error_code
                ' becomes "002".
                Dim stringSeparators() As Char = {"|"c}
                Dim codes() As String = ex.Message.Split(stringSeparators)
                Dim error_code As String
                ' Every other code must make up the entire message to match a Case below.
                If codes(0) = "002" Then
                    error_code = "002"
                Else : error_code = ex.Message
                End If

                Select Case error_code
                    Case "001"
                        _WordLetterOutResponseInfo.ErrorCode = "001"
                        ' Unlike FinishState, these branches return full display sentences rather
                        ' than message keys.
                        _WordLetterOutResponseInfo.ErrorMessage = "This PVT has been moved to another state by another user while you were setting up this action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                    Case "003"
                        _WordLetterOutResponseInfo.ErrorCode = "003"
                        _WordLetterOutResponseInfo.ErrorMessage = "This PVT can not be send back to the previous stage as previous stage is empty. This operation has been stopped. Please check the PVT history to determine what state changes has been done."
                    Case "100"
                        _WordLetterOutResponseInfo.ErrorCode = "100"
                        _WordLetterOutResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case "002"
                        _WordLetterOutResponseInfo.ErrorCode = "002"
                        ' codes(1) needs a pipe in the message. If it is missing, the
                        ' IndexOutOfRangeException raised inside this Catch is not handled by the
                        ' sibling Catch below and reaches the caller. With "002|ABC" the result
                        ' reads "A Code 12 Charge cannot be applied to ABC."
                        _WordLetterOutResponseInfo.ErrorMessage = "A Code 12 Charge cannot be applied to " & codes(1) & "."
                    Case Else
                        ' Unmatched SQL errors report the server error number as text, together
                        ' with the raw message.
                        _WordLetterOutResponseInfo.ErrorCode = CStr(ex.Number)
                        _WordLetterOutResponseInfo.ErrorMessage = ex.Message
                End Select

            Catch ex As Exception
                ' Other exceptions from the call or from CStr are reported as "111".
                _WordLetterOutResponseInfo.ErrorCode = "111"
                _WordLetterOutResponseInfo.ErrorMessage = ex.Message
            Finally
                ' As in FinishState, this only drops the local array reference.
                args = Nothing
            End Try
        End Sub
#End Region

    End Class
End Namespace
