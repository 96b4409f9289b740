' Turns the request objects held on a BO_Ticket into SqlParameter arrays and runs ticket stored
' procedures through SqlHelper. The procedures cover sending a letter, receiving a letter
' (optionally followed by putting the ticket on hold), marking a successful login, changing a
' ticket's state, and saving history details. Each method except LoginSuccessed reads one request
' object and reports back on a matching response object instead of throwing: "000" means success,
' "111" means a non-SQL exception, and any other code is the SqlException number or a fixed code
' the procedure raised as its message. The request object must be filled before the call, and the
' response read afterwards.
Imports System
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
    Partial Public Class BO_Ticket
        Implements IDisposable


#Region "Letter Out"
        ''' <summary>
        ''' Sends all letter-out fields to GTKT_SP_LetterOut in one call; on success the value the
        ''' procedure returns is placed in ErrorMessage, not in a dedicated field.
        ''' </summary>
        Public Sub letterOut()


            ' An upper bound of 25 gives 26 slots, matching params(0) through params(25); adding a
            ' parameter means raising this bound, or the new index throws
            ' IndexOutOfRangeException.
            Dim params(25) As SqlParameter
            params(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            params(0).Value = _letterOutRequestInfo.intTicketID

            params(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            params(1).Value = _letterOutRequestInfo.intAttendantId

            params(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            params(2).Value = _letterOutRequestInfo.dtEventDateTime

            params(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
            params(3).Value = _letterOutRequestInfo.intStageID

            params(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
            ' An empty string is sent as SQL NULL rather than as an empty string. These string
            ' fields must not be Nothing, because .Equals is called on them here, before the Try,
            ' so that exception would reach the caller instead of the response object.
            params(4).Value = IIf(_letterOutRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.ntxtEventNotes)

            params(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
            params(5).Value = IIf(_letterOutRequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.ntxtTicketCorrespodenceTextForMerge)

            params(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
            params(6).Value = IIf(_letterOutRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvCorrespondenceName)

            params(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
            params(7).Value = IIf(_letterOutRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvCorrespondenceAddr1)

            params(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
            params(8).Value = IIf(_letterOutRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvCorrespondenceAddr2)

            params(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
            params(9).Value = IIf(_letterOutRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvCorrespondenceAddr3)

            params(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
            params(10).Value = IIf(_letterOutRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvCorrespondenceAddr4)

            params(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
            params(11).Value = IIf(_letterOutRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvCorrespondenceAddr5)

            params(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
            params(12).Value = IIf(_letterOutRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvCorrespondencePostCode)

            params(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
            params(13).Value = IIf(_letterOutRequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvSignatoryName)

            params(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
            params(14).Value = IIf(_letterOutRequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvSignatoryTitle)

            params(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
            params(15).Value = IIf(_letterOutRequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _letterOutRequestInfo.nvSignatoryPhoneNumber)

            params(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
            ' Zero is treated as "not chosen" and sent as NULL; for example, intReasonID 0 goes as
            ' NULL, while 7 goes as 7. The same rule applies to AssignedTo and both MIME type ids
            ' below.
            params(16).Value = IIf(_letterOutRequestInfo.intReasonID = 0, Convert.DBNull, _letterOutRequestInfo.intReasonID)

            params(17) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
            params(17).Value = IIf(_letterOutRequestInfo.intAssignedTo = 0, Convert.DBNull, _letterOutRequestInfo.intAssignedTo)

            params(18) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
            ' Unlike most of the strings above, the operation is passed as-is, with no
            ' empty-to-NULL mapping; the same goes for the event date text, file name and letter
            ' content below.
            params(18).Value = _letterOutRequestInfo.nvOperation

            params(19) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
            params(19).Value = _letterOutRequestInfo.nvEventDateTime

            params(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
            params(20).Value = IIf(_letterOutRequestInfo.intStoredMIMEType = 0, Convert.DBNull, _letterOutRequestInfo.intStoredMIMEType)

            params(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
            params(21).Value = IIf(_letterOutRequestInfo.intOutputMIMEType = 0, Convert.DBNull, _letterOutRequestInfo.intOutputMIMEType)

            params(22) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
            params(22).Value = _letterOutRequestInfo.nvOriginalFileName

            params(23) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
            params(23).Value = _letterOutRequestInfo.ntxtLetterContent


            ' No size is given, so the parameter size follows the byte array assigned below.
            params(24) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)

            ' VBStoredData carries the binary as Base64 text. An empty or Nothing value becomes
            ' NULL; otherwise it is decoded to bytes, and malformed Base64 throws FormatException
            ' here, outside the Try.
            If String.IsNullOrEmpty(_letterOutRequestInfo.VBStoredData) Then
                params(24).Value = Convert.DBNull
            Else
                params(24).Value = System.Convert.FromBase64String(_letterOutRequestInfo.VBStoredData)
            End If

            params(25) = New SqlParameter("@bit_Address", SqlDbType.Bit)
            params(25).Value = _letterOutRequestInfo.bitAddress

            Try

                Dim intEventId As String

                ' ExecuteScalar returns the first column of the first row the procedure yields,
                ' and it is stored as text; that value is what callers receive in ErrorMessage on
                ' success.
                intEventId = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_LetterOut]", params)

                _letterOutResponseInfo.ErrorCode = "000"
                _letterOutResponseInfo.ErrorMessage = intEventId
            Catch ex As SqlException
                Dim l_strMessage As String = ex.Message
                ' The procedure signals that another user changed the ticket's state by raising an
                ' error whose message text is exactly "001"; any other message falls through to
                ' the raw SQL error.
                If l_strMessage = "001" Then
                    _letterOutResponseInfo.ErrorCode = "001"
                    _letterOutResponseInfo.ErrorMessage = "This PVT has been moved to another state by another user while you were setting up this action. This operation has been stopped. Please check the PVT history to determine what action has been taken."

                Else
                    ' The SQL Server error number becomes the code, so codes other than 000, 001
                    ' and 111 are database error numbers.
                    _letterOutResponseInfo.ErrorCode = ex.Number
                    _letterOutResponseInfo.ErrorMessage = ex.Message
                End If
            Catch ex As Exception
                _letterOutResponseInfo.ErrorCode = "111"
                _letterOutResponseInfo.ErrorMessage = ex.Message
            Finally
                ' This only clears the local reference; the parameters were already used by the
                ' call above.
                params = Nothing
            End Try
        End Sub
#End Region

#Region "Login successfully "
        ''' <summary>
        ''' Marks the login event identified by intEventId through GTKT_SP_LoginSuccessed; unlike
        ''' the other methods here, it has no Catch and writes no response object.
        ''' </summary>
        Public Sub LoginSuccessed(intEventId As Integer)

            Dim params(0) As SqlParameter


            params(0) = New SqlParameter("@intEventId", SqlDbType.Int)
            params(0).Value = intEventId

            Try

                ' Every failure is passed on to the caller, so it can tell whether the login was
                ' marked.
                SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_LoginSuccessed]", params)

            Finally
                ' Runs whether the call succeeded or threw, and only drops the local array
                ' reference.
                params = Nothing
            End Try
        End Sub


#End Region

#Region "Letter In"
        ''' <summary>
        ''' Records an incoming letter through GTKT_SP_LetterIn, then, only if that succeeded and
        ''' bitLetterHold is set, makes a second call to GTKT_SP_PutTicketOnHold. Both calls report
        ''' into the same _letterInResponseInfo, so the second overwrites the first.
        ''' </summary>
        Public Sub letterIn()


            Dim params(8) As SqlParameter

            params(0) = New SqlParameter("@intTicketID", SqlDbType.BigInt)
            params(0).Value = _letterInRequestInfo.intTicketID

            params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            params(1).Value = _letterInRequestInfo.intAttendantId

            params(2) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            params(2).Value = _letterInRequestInfo.dtEventDateTime

            params(3) = New SqlParameter("@intStageID", SqlDbType.Int)
            params(3).Value = _letterInRequestInfo.intStageID

            params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            ' Notes are passed unchanged; there is no empty-to-NULL mapping as used for the file
            ' name.
            params(4).Value = _letterInRequestInfo.ntxtNotes

            params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
            params(5).Value = IIf(_letterInRequestInfo.intReasonID = 0, Convert.DBNull, _letterInRequestInfo.intReasonID)

            params(6) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
            params(6).Value = IIf(_letterInRequestInfo.intAssignedTo = 0, Convert.DBNull, _letterInRequestInfo.intAssignedTo)

            params(7) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 500)
            ' The file path field feeds the @nv_OriginalFileName parameter, which allows up to 500
            ' characters, wider than the 50 used for the file name in letterOut.
            params(7).Value = IIf(_letterInRequestInfo.nvOriginalFilePath.Equals(String.Empty), Convert.DBNull, _letterInRequestInfo.nvOriginalFilePath)

            ' The document arrives as Base64 text and is decoded into bytes for an Image column;
            ' an empty string becomes NULL. As with letterOut, a Nothing value or bad Base64
            ' throws before the Try.
            params(8) = New SqlParameter("@bin_Document", SqlDbType.Image)
            If _letterInRequestInfo.nvDocument.Equals(String.Empty) Then
                params(8).Value = Convert.DBNull
            Else
                params(8).Value = Convert.FromBase64String(_letterInRequestInfo.nvDocument)
            End If


            ' Declared outside the Try but only used inside it; the value is returned to the
            ' caller through ErrorMessage.
            Dim intEventId As String
            Try


                intEventId = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_LetterIn]", params)

                _letterInResponseInfo.ErrorCode = "000"
                _letterInResponseInfo.ErrorMessage = intEventId
            Catch ex As SqlException
                Dim l_strMessage As String = ex.Message
                If l_strMessage = "001" Then
                    _letterInResponseInfo.ErrorCode = "001"
                    _letterInResponseInfo.ErrorMessage = "This PVT has been moved to another state by another user while you were setting up this action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                    ' Return exits the Sub after Finally runs, so the hold step below is skipped
                    ' whenever the letter-in call fails. Removing these Returns would let a failed
                    ' letter-in still put the ticket on hold.
                    Return
                Else
                    _letterInResponseInfo.ErrorCode = ex.Number
                    _letterInResponseInfo.ErrorMessage = ex.Message
                    Return
                End If
            Catch ex As Exception
                _letterInResponseInfo.ErrorCode = "111"
                _letterInResponseInfo.ErrorMessage = ex.Message
                Return
            Finally
                params = Nothing
            End Try

            ' Reached only when the letter-in call succeeded, because each Catch above returns.
            If _letterInRequestInfo.bitLetterHold = True Then

                ' Nine parameters, 0 to 8. The first seven repeat the letter-in values, then the
                ' hold flag and hold days are added; the file name and document are not sent.
                Dim paramsHold(8) As SqlParameter

                paramsHold(0) = New SqlParameter("@intTicketID", SqlDbType.BigInt)
                paramsHold(0).Value = _letterInRequestInfo.intTicketID

                paramsHold(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
                paramsHold(1).Value = _letterInRequestInfo.intAttendantId

                paramsHold(2) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
                paramsHold(2).Value = _letterInRequestInfo.dtEventDateTime

                paramsHold(3) = New SqlParameter("@intStageID", SqlDbType.Int)
                paramsHold(3).Value = _letterInRequestInfo.intStageID

                paramsHold(4) = New SqlParameter("@strNotes", SqlDbType.NText)
                paramsHold(4).Value = _letterInRequestInfo.ntxtNotes

                paramsHold(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
                paramsHold(5).Value = IIf(_letterInRequestInfo.intReasonID = 0, Convert.DBNull, _letterInRequestInfo.intReasonID)

                paramsHold(6) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
                paramsHold(6).Value = IIf(_letterInRequestInfo.intAssignedTo = 0, Convert.DBNull, _letterInRequestInfo.intAssignedTo)

                paramsHold(7) = New SqlParameter("@bitLetterInHold", SqlDbType.Bit)
                paramsHold(7).Value = _letterInRequestInfo.bitLetterHold

                paramsHold(8) = New SqlParameter("@DaysHold", SqlDbType.Int)
                ' Zero days is sent as NULL, so the procedure receives no day count rather than 0.
                paramsHold(8).Value = IIf(_letterInRequestInfo.DaysHold = 0, Convert.DBNull, _letterInRequestInfo.DaysHold)

                Dim strHold As String
                Try

                    ' Runs as a separate call after the letter-in has already completed. A failure
                    ' here is reported in the response, but this code does not undo the letter-in.
                    ' On success the event id from the first call is replaced in ErrorMessage by
                    ' this call's result.
                    strHold = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PutTicketOnHold]", paramsHold)

                    _letterInResponseInfo.ErrorCode = "000"
                    _letterInResponseInfo.ErrorMessage = strHold
                Catch ex As SqlException
                    Dim l_strMessage As String = ex.Message
                    ' The hold procedure can raise three fixed messages: "001" (cancelled by
                    ' another user), "002" (moved to a state that disallows the action), and "100"
                    ' (the target stage is not an allowed next stage). Each is mapped to its own
                    ' user text.
                    If l_strMessage = "001" Then
                        _letterInResponseInfo.ErrorCode = "001"
                        _letterInResponseInfo.ErrorMessage = "This PVT has been cancelled by another user, while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                    ElseIf l_strMessage = "002" Then
                        _letterInResponseInfo.ErrorCode = "002"
                        _letterInResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                    ElseIf l_strMessage = "100" Then
                        _letterInResponseInfo.ErrorCode = "100"
                        _letterInResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Else
                        _letterInResponseInfo.ErrorCode = ex.Number
                        _letterInResponseInfo.ErrorMessage = ex.Message
                    End If
                Catch ex As Exception
                    _letterInResponseInfo.ErrorCode = "111"
                    _letterInResponseInfo.ErrorMessage = ex.Message
                Finally
                    paramsHold = Nothing
                End Try


            End If
        End Sub

#End Region

#Region "State Machine Engine"
        ''' <summary>
        ''' Sends an operation for a ticket and stage to GTKT_SP_StateMachineEngine. Nothing is read
        ''' back, so success leaves ErrorMessage empty, and errors use only the raw SQL number or
        ''' "111", with none of the fixed-message mapping the letter methods use.
        ''' </summary>
        Public Sub changeTicketState()

            Dim params(7) As SqlParameter
            params(0) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
            params(0).Value = _stateMachineRequestInfo.nvOperation

            params(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            params(1).Value = _stateMachineRequestInfo.intTicketID

            params(2) = New SqlParameter("@int_StageID", SqlDbType.Int)
            params(2).Value = _stateMachineRequestInfo.intStageID

            params(3) = New SqlParameter("@dt_NextStageDate", SqlDbType.DateTime)
            ' dtNextStageDate is nullable. When it has no value it goes as NULL; otherwise its
            ' inner DateTime is sent.
            If _stateMachineRequestInfo.dtNextStageDate IsNot Nothing Then
                params(3).Value = _stateMachineRequestInfo.dtNextStageDate.Value
            Else
                params(3).Value = Convert.DBNull
            End If

            ' The three money amounts are passed as-is. A zero here is sent as 0, not NULL, unlike
            ' the zero-means-NULL ids elsewhere in this class.
            params(4) = New SqlParameter("@mon_AdditionalCharge", SqlDbType.Money)
            params(4).Value = _stateMachineRequestInfo.monAdditionalCharge

            params(5) = New SqlParameter("@mon_AdditionalCharge_Ticket", SqlDbType.Money)
            params(5).Value = _stateMachineRequestInfo.monAdditionalChargeTicket

            params(6) = New SqlParameter("@mon_BalanceOutstanding", SqlDbType.Money)
            params(6).Value = _stateMachineRequestInfo.monBalanceOutstanding

            params(7) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            params(7).Value = _stateMachineRequestInfo.dtEventDateTime

            Try
                SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_StateMachineEngine]", params)

                _stateMachineResponseInfo.ErrorCode = "000"
                _stateMachineResponseInfo.ErrorMessage = String.Empty
            Catch ex As SqlException
                Dim message As String = ex.Message
                _stateMachineResponseInfo.ErrorCode = ex.Number
                _stateMachineResponseInfo.ErrorMessage = ex.Message
            Catch ex As Exception
                _stateMachineResponseInfo.ErrorCode = "111"
                _stateMachineResponseInfo.ErrorMessage = ex.Message
            Finally
                params = Nothing
            End Try
        End Sub
#End Region

#Region "save History Details"
        ''' <summary>
        ''' Stores a text description against an attachment identified by type and id through
        ''' GTKT_SP_saveHistoryDetails, and reports into _saveHistoryDetailsResponseInfo in the same
        ''' way as changeTicketState.
        ''' </summary>
        Public Sub saveHistoryDetails()

            Dim Params(2) As SqlParameter

            ' A Char parameter with no size set takes its size from the value assigned.
            Params(0) = New SqlParameter("@nvAttachmentType", SqlDbType.Char)
            Params(0).Value = _saveHistoryDetailsRequestInfo.strAttachmentType

            Params(1) = New SqlParameter("@intAttachmentId", SqlDbType.Int)
            Params(1).Value = _saveHistoryDetailsRequestInfo.intAttachmentId

            Params(2) = New SqlParameter("@ntxtTextDesc", SqlDbType.NText)
            ' The description is passed without an empty-to-NULL mapping, so an empty string is
            ' stored as empty text.
            Params(2).Value = _saveHistoryDetailsRequestInfo.ntxtTextDesc

            Try

                ' Execute the stored procedure
                SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_saveHistoryDetails]", Params)

                _saveHistoryDetailsResponseInfo.ErrorCode = "000"
                _saveHistoryDetailsResponseInfo.ErrorMessage = String.Empty


            Catch ex As SqlException
                Dim message As String = ex.Message

                ' The raw SQL error number and message are returned; there is no mapping of
                ' procedure-raised codes in this method.
                _saveHistoryDetailsResponseInfo.ErrorCode = ex.Number
                _saveHistoryDetailsResponseInfo.ErrorMessage = ex.Message

            Catch ex As Exception

                _saveHistoryDetailsResponseInfo.ErrorCode = "111"
                _saveHistoryDetailsResponseInfo.ErrorMessage = ex.Message

            Finally
                Params = Nothing
            End Try

        End Sub
#End Region

    End Class
End Namespace
