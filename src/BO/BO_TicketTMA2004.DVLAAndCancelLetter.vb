' Sends two ticket actions to SQL Server stored procedures and reports how each went, and holds
' the disposal hooks of BO_TicketTMA2004. Each action reads its inputs from a request-info member
' of the class. It builds a fixed array of SqlParameters in which blank text and zero ids become
' database NULL. It then runs the procedure through DAL.SqlHelper.ExecuteScalar and writes an
' ErrorCode and ErrorMessage into a matching response-info member. Callers must fill the request
' member before the call and read the response member after it: "000" marks success, known
' procedure-raised codes are turned into user text, and "111" marks any non-SQL exception.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports torriZa.DAL


Namespace BO

	Partial Public Class BO_TicketTMA2004
        Implements IDisposable


        ''' <summary>
        ''' Records the ProcessDVLAVQ5TMA2004 action for the ticket described in
        ''' _ProcessDVLAVQ5TMA2004RequestInfo. Returns True only when the procedure completes. When
        ''' either Catch runs, the function value is never assigned, so it returns the Boolean
        ''' default False and the reason is left in _ProcessDVLAVQ5TMA2004ResponseInfo.
        ''' </summary>
        Public Function ProcessDVLAVQ5TMA2004() As Boolean

            ' A VB array bound of 16 gives 17 slots, indices 0 to 16, one per procedure parameter;
            ' adding a parameter means raising the bound as well as filling the new slot.
            Dim arParams(16) As SqlParameter
            arParams(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
            arParams(0).Value = _ProcessDVLAVQ5TMA2004RequestInfo.intTicketID
            arParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            arParams(1).Value = _ProcessDVLAVQ5TMA2004RequestInfo.intAttendantID

            arParams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            arParams(2).Value = _ProcessDVLAVQ5TMA2004RequestInfo.strNotes

            arParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            arParams(3).Value = _ProcessDVLAVQ5TMA2004RequestInfo.dtEventDateTime

            arParams(4) = New SqlParameter("@intStageId", SqlDbType.Int)
            arParams(4).Value = _ProcessDVLAVQ5TMA2004RequestInfo.intStageID
            arParams(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
            ' A reason id of 0 is sent as NULL, so intReasonID = 0 gives @intReasonId NULL while 7
            ' gives 7. IIf evaluates both branches and returns Object, which lets DBNull.Value and
            ' an Integer share one expression.
            arParams(5).Value = IIf(_ProcessDVLAVQ5TMA2004RequestInfo.intReasonID = 0, DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.intReasonID)

            arParams(6) = New SqlParameter("@strNewName", SqlDbType.NVarChar, 200)
            ' Null and empty strings both become NULL here and in the address, postcode and
            ' country fields below, so only supplied details reach the procedure as values; a
            ' value of spaces is still sent as given.
            arParams(6).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strNewName), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strNewName)

            arParams(7) = New SqlParameter("@strNewAddress1", SqlDbType.NVarChar, 200)
            arParams(7).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress1), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress1)

            arParams(8) = New SqlParameter("@strNewAddress2", SqlDbType.NVarChar, 200)
            arParams(8).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress2), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress2)

            arParams(9) = New SqlParameter("@strNewAddress3", SqlDbType.NVarChar, 200)
            arParams(9).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress3), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress3)

            arParams(10) = New SqlParameter("@strNewAddress4", SqlDbType.NVarChar, 200)
            arParams(10).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress4), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress4)

            arParams(11) = New SqlParameter("@strNewAddress5", SqlDbType.NVarChar, 200)
            arParams(11).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress5), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strNewAddress5)

            arParams(12) = New SqlParameter("@strNewPostcode", SqlDbType.NVarChar, 200)
            arParams(12).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strNewPostcode), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strNewPostcode)

            arParams(13) = New SqlParameter("@strNewCountry", SqlDbType.NVarChar, 200)
            arParams(13).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strNewCountry), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strNewCountry)

            ' Make, model and colour allow up to 1600 characters, against 200 for the name and
            ' address fields above.
            arParams(14) = New SqlParameter("@strMake", SqlDbType.NVarChar, 1600)
            arParams(14).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strMake), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strMake)

            arParams(15) = New SqlParameter("@strModel", SqlDbType.NVarChar, 1600)
            arParams(15).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strModel), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strModel)

            arParams(16) = New SqlParameter("@strColour", SqlDbType.NVarChar, 1600)
            arParams(16).Value = IIf(String.IsNullOrEmpty(_ProcessDVLAVQ5TMA2004RequestInfo.strColour), DBNull.Value, _ProcessDVLAVQ5TMA2004RequestInfo.strColour)

            Dim strResult As String
            Dim SQLex As SqlException
            Dim ex As Exception

            Try

                ' ExecuteScalar returns the first column of the first row as Object, and the
                ' assignment turns it into text; on success that text is passed back as
                ' ErrorMessage beside code "000".
                strResult = DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, System.Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_ProcessDVLAVQ5TMA2004]", arParams)

                _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorCode = "000"
                _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorMessage = strResult
                ProcessDVLAVQ5TMA2004 = True

            Catch SQLex
                ' The procedure signals known conflicts by raising an error whose message is
                ' exactly a three-digit code, so the match is on Message rather than Number. Any
                ' other SQL error keeps its own text, and its Number is converted to a string to
                ' serve as the code.
                Select Case SQLex.Message
                    Case "002"
                        _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorCode = "002"
                        _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case "001"
                        _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorCode = "001"
                        _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                    Case "100"
                        _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorCode = "100"
                        _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Else
                        _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorCode = SQLex.Number
                        _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorMessage = SQLex.Message
                End Select

            Catch ex
                ' Every non-SQL failure shares code "111" with the exception's own message. This
                ' clause must stay after the SqlException one, since an Exception catch placed
                ' first would take SQL errors too.
                _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorCode = "111"
                _ProcessDVLAVQ5TMA2004ResponseInfo.ErrorMessage = ex.Message
            Finally
                ' Runs on every path, dropping the local reference to the parameter array once the
                ' call is over.
                arParams = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Runs the CancelLetterOutTMA2004 action from _CancelLetterOutTMA2004RequestInfo, sending
        ''' event details, a correspondence address, signatory details and an optional stored
        ''' document in one procedure call. Being a Sub, it reports only through
        ''' _CancelLetterOutTMA2004ResponseInfo, where "000" means the call completed.
        ''' </summary>
        Public Sub CancelLetterOutTMA2004()

            ' A bound of 24 gives 25 slots, indices 0 to 24, each filled below before the call.
            Dim arParams(24) As SqlParameter

            ' The ticket id goes as BigInt here, whereas ProcessDVLAVQ5TMA2004 sends it as Int.
            arParams(0) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            arParams(0).Value = _CancelLetterOutTMA2004RequestInfo.intTicketID
            arParams(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            arParams(1).Value = _CancelLetterOutTMA2004RequestInfo.intAttendantId
            arParams(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            arParams(2).Value = _CancelLetterOutTMA2004RequestInfo.dtEventDateTime

            arParams(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
            arParams(3).Value = _CancelLetterOutTMA2004RequestInfo.intStageID

            arParams(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
            ' Only an exact empty string is turned into NULL for the notes, merge text, name,
            ' address and signatory fields; any other value, including spaces, is sent unchanged.
            arParams(4).Value = IIf(_CancelLetterOutTMA2004RequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.ntxtEventNotes)

            arParams(5) = New SqlParameter("@ntxt_TicketCorrespodenceTextForMerge", SqlDbType.NText)
            arParams(5).Value = IIf(_CancelLetterOutTMA2004RequestInfo.ntxtTicketCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.ntxtTicketCorrespodenceTextForMerge)


            arParams(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
            arParams(6).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvCorrespondenceName)
            arParams(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
            arParams(7).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr1)
            arParams(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
            arParams(8).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr2)
            arParams(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
            arParams(9).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr3)
            arParams(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
            arParams(10).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr4)
            arParams(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
            arParams(11).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvCorrespondenceAddr5)
            arParams(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
            arParams(12).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvCorrespondencePostCode)
            arParams(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
            arParams(13).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvSignatoryName)
            arParams(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
            arParams(14).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvSignatoryTitle)
            arParams(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
            arParams(15).Value = IIf(_CancelLetterOutTMA2004RequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.nvSignatoryPhoneNumber)

            arParams(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
            ' Zero means none for the reason, assignee and both MIME type ids, and each such zero
            ' is sent as NULL; for example, intAssignedTo = 0 leaves @int_AssignedTo NULL.
            arParams(16).Value = IIf(_CancelLetterOutTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.intReasonID)

            ' The event time is passed twice, as the DateTime above and as this text form, and the
            ' two are not compared here.
            arParams(17) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
            arParams(17).Value = _CancelLetterOutTMA2004RequestInfo.nvEventDateTime
            arParams(18) = New SqlParameter("@bit_Address", SqlDbType.Bit, 2)
            arParams(18).Value = _CancelLetterOutTMA2004RequestInfo.bitAddress

            arParams(19) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
            arParams(19).Value = IIf(_CancelLetterOutTMA2004RequestInfo.intAssignedTo = 0, Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.intAssignedTo)
            arParams(20) = New SqlParameter("@int_StoredMIMETYPE", SqlDbType.Int)
            arParams(20).Value = IIf(_CancelLetterOutTMA2004RequestInfo.intStoredMIMEType = 0, Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.intStoredMIMEType)
            arParams(21) = New SqlParameter("@int_OutPutMIMETYPE", SqlDbType.Int)
            arParams(21).Value = IIf(_CancelLetterOutTMA2004RequestInfo.intOutputMIMEType = 0, Convert.DBNull, _CancelLetterOutTMA2004RequestInfo.intOutputMIMEType)
            arParams(22) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 50)
            ' The original file name goes through as given, with no empty-to-NULL mapping.
            arParams(22).Value = _CancelLetterOutTMA2004RequestInfo.nvOriginalFileName
            arParams(23) = New SqlParameter("@vb_StoredData", SqlDbType.VarBinary)
            ' The stored document arrives as Base64 text and is decoded to bytes for the VarBinary
            ' parameter, while a null or empty value sends NULL. Decoding happens before the Try,
            ' so malformed Base64 raises FormatException to the caller rather than producing code
            ' "111".
            If String.IsNullOrEmpty(_CancelLetterOutTMA2004RequestInfo.VBStoredData) Then
                arParams(23).Value = Convert.DBNull
            Else
                arParams(23).Value = Convert.FromBase64String(_CancelLetterOutTMA2004RequestInfo.VBStoredData)
            End If
            arParams(24) = New SqlParameter("@ntxt_LetterContent", SqlDbType.NText)
            ' Letter content is sent as given, so an empty string reaches the procedure as empty
            ' text, not NULL.
            arParams(24).Value = (_CancelLetterOutTMA2004RequestInfo.ntxtLetterContent)
            Dim strResult As String
            Dim SQLex As SqlException
            Dim ex As Exception

            Try

                ' On success the scalar result, converted to text, becomes ErrorMessage alongside
                ' code "000".
                strResult = DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, System.Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_CancelLetterOutTMA2004]", arParams)
                _CancelLetterOutTMA2004ResponseInfo.ErrorCode = "000"
                _CancelLetterOutTMA2004ResponseInfo.ErrorMessage = strResult


            Catch SQLex
                ' Only code "001" is turned into user text here; any other SQL error keeps its
                ' message, with its Number as the code, as in ProcessDVLAVQ5TMA2004.
                Select Case SQLex.Message
                    Case "001"
                        _CancelLetterOutTMA2004ResponseInfo.ErrorCode = "001"
                        _CancelLetterOutTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                    Case Else
                        _CancelLetterOutTMA2004ResponseInfo.ErrorCode = SQLex.Number
                        _CancelLetterOutTMA2004ResponseInfo.ErrorMessage = SQLex.Message
                End Select

            Catch ex
                ' A non-SQL exception during the call maps to code "111" with the exception's
                ' message.
                _CancelLetterOutTMA2004ResponseInfo.ErrorCode = "111"
                _CancelLetterOutTMA2004ResponseInfo.ErrorMessage = ex.Message
            Finally
                arParams = Nothing
            End Try


        End Sub

        ''' <summary>
        ''' Only sets disposedValue, without consulting the disposing argument. Being Overridable, a
        ''' derived class can release its own resources and then call this.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            Me.disposedValue = True
        End Sub

        ''' <summary>
        ''' IDisposable entry point: runs the disposal with disposing True, then tells the garbage
        ''' collector to skip finalization for this object.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


    End Class
End Namespace
