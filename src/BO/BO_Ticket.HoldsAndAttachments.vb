' Sends ticket hold, hold release, attachment, representation and document actions to SQL Server
' stored procedures and records how each one ended. Each public method reads its own request-info
' field of the partial class and turns it into a SqlParameter array. It runs the procedure through
' the shared ExecuteScalar helper with the common connection string, then writes an ErrorCode and
' ErrorMessage into the matching response-info field. Callers must fill the request field before
' the call and read the response field afterwards, because nothing is returned directly. Success
' is reported as "000" with the procedure's scalar result as the message. Refusals raised by a
' procedure as short code messages are mapped to message keys or sentences, other SQL errors carry
' the server error number, and any other exception inside the Try becomes "111".
Imports System.Data.SqlClient
Imports torriZa.DAL.SqlHelper
Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

    ''' <summary>
    ''' Reads _PutTicketOnHoldRequestInfo and fills _PutTicketOnHoldResponseInfo; the stored
    ''' procedure decides whether the hold is allowed and signals a refusal by raising an error
    ''' whose message text is a three-digit code.
    ''' </summary>
    Public Sub PutTicketOnHold()
        Dim prams(8) As SqlParameter
        prams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        prams(0).Value = _PutTicketOnHoldRequestInfo.intAttendantId

        prams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        prams(1).Value = _PutTicketOnHoldRequestInfo.intTicketID

        prams(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' IIf evaluates both branches and returns Object, so 0 becomes a database NULL and any
        ' other value is sent unchanged; an unassigned user given as 0 reaches the procedure as
        ' NULL rather than as user 0.
        prams(2).Value = IIf(_PutTicketOnHoldRequestInfo.intUserAssignedTo = 0, Convert.DBNull, _PutTicketOnHoldRequestInfo.intUserAssignedTo)

        prams(3) = New SqlParameter("@intStageID", SqlDbType.Int)
        prams(3).Value = _PutTicketOnHoldRequestInfo.intStageID

        prams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        prams(4).Value = _PutTicketOnHoldRequestInfo.dtEventDateTime

        prams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        prams(5).Value = _PutTicketOnHoldRequestInfo.strNotes

        prams(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Same zero-to-NULL rule as the assigned user: an intReasonID of 0 sends NULL, while an
        ' intReasonID of 7 sends 7.
        prams(6).Value = IIf(_PutTicketOnHoldRequestInfo.intReasonID = 0, Convert.DBNull, _PutTicketOnHoldRequestInfo.intReasonID)

        prams(7) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        prams(7).Value = _PutTicketOnHoldRequestInfo.nvLocaleID

        Try
            ' The scalar returned by the procedure becomes the success message; it is converted to
            ' String inside the Try, so a failed conversion lands in the general handler with code
            ' 111 instead of escaping to the caller.
            Dim result As String = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PutTicketOnHold]", prams)
            _PutTicketOnHoldResponseInfo.ErrorCode = "000"
            _PutTicketOnHoldResponseInfo.ErrorMessage = result
        Catch ex As SqlException
            ' The procedure reports business refusals through the exception message text, so the
            ' message, not the error number, is compared with the known codes; an exact match is
            ' required, so "001 " with a trailing space would fall through to the generic branch.
            Dim iCode As String = ex.Message
            If iCode = "001" Then
                _PutTicketOnHoldResponseInfo.ErrorCode = "001"
                _PutTicketOnHoldResponseInfo.ErrorMessage = "PCNCancelled"
            ElseIf iCode = "002" Then
                _PutTicketOnHoldResponseInfo.ErrorCode = "002"
                _PutTicketOnHoldResponseInfo.ErrorMessage = "WSFinishStateMovedState"
            ElseIf iCode = "100" Then
                _PutTicketOnHoldResponseInfo.ErrorCode = "100"
                _PutTicketOnHoldResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"

            Else
                ' An unrecognised SQL error keeps the server error number as its code, so error
                ' number 547 is stored as "547", and the raw server message is passed through
                ' unchanged.
                _PutTicketOnHoldResponseInfo.ErrorCode = CStr(ex.Number)
                _PutTicketOnHoldResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Every non-SQL failure inside the Try shares code 111, which is distinct from all the
            ' procedure codes matched in this class.
            _PutTicketOnHoldResponseInfo.ErrorCode = "111"
            _PutTicketOnHoldResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Only clears the local array reference; it does not change anything already written
            ' to the response field.
            prams = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Follows the same steps as PutTicketOnHold but also sends the next stage date, and it
    ''' recognises one extra refusal code, 003, from its procedure.
    ''' </summary>
    Public Sub RemoveHoldFromTicket()
        Dim prams(9) As SqlParameter
        prams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        prams(0).Value = _RemoveHoldFromTicketRequestInfo.intAttendantId

        prams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        prams(1).Value = _RemoveHoldFromTicketRequestInfo.intTicketID

        prams(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' System.DBNull.Value and Convert.DBNull are the same value, so this behaves exactly like
        ' the Convert.DBNull form used for the other nullable IDs.
        prams(2).Value = IIf(_RemoveHoldFromTicketRequestInfo.intUserAssignedTo = 0, System.DBNull.Value, _RemoveHoldFromTicketRequestInfo.intUserAssignedTo)

        prams(3) = New SqlParameter("@intStageID", SqlDbType.Int)
        prams(3).Value = _RemoveHoldFromTicketRequestInfo.intStageID

        prams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        prams(4).Value = _RemoveHoldFromTicketRequestInfo.dtEventDateTime

        prams(5) = New SqlParameter("@dtNextStageDate", SqlDbType.DateTime)
        ' Sent as given, with no NULL substitution, unlike the assigned user and reason IDs.
        prams(5).Value = _RemoveHoldFromTicketRequestInfo.dtNextStageDate

        prams(6) = New SqlParameter("@strNotes", SqlDbType.NText)
        prams(6).Value = _RemoveHoldFromTicketRequestInfo.strNotes

        prams(7) = New SqlParameter("@intReasonID", SqlDbType.Int)
        prams(7).Value = IIf(_RemoveHoldFromTicketRequestInfo.intReasonID = 0, Convert.DBNull, _RemoveHoldFromTicketRequestInfo.intReasonID)

        prams(8) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        prams(8).Value = _RemoveHoldFromTicketRequestInfo.nvLocaleID
        Try
            Dim result As String = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RemoveHoldFromTicket]", prams)
            _RemoveHoldFromTicketResponseInfo.ErrorCode = "000"
            _RemoveHoldFromTicketResponseInfo.ErrorMessage = result
        Catch ex As SqlException
            Dim iCode As String = ex.Message
            If iCode = "001" Then
                _RemoveHoldFromTicketResponseInfo.ErrorCode = "001"
                _RemoveHoldFromTicketResponseInfo.ErrorMessage = "PCNCancelled"
            ElseIf iCode = "002" Then
                _RemoveHoldFromTicketResponseInfo.ErrorCode = "002"
                _RemoveHoldFromTicketResponseInfo.ErrorMessage = "WSFinishStateMovedState"
            ElseIf iCode = "100" Then
                _RemoveHoldFromTicketResponseInfo.ErrorCode = "100"
                _RemoveHoldFromTicketResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"

            ElseIf iCode = "003" Then
                _RemoveHoldFromTicketResponseInfo.ErrorCode = "003"
                _RemoveHoldFromTicketResponseInfo.ErrorMessage = "WSFinishStateNotPermitted"

            Else
                _RemoveHoldFromTicketResponseInfo.ErrorCode = CStr(ex.Number)
                _RemoveHoldFromTicketResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _RemoveHoldFromTicketResponseInfo.ErrorCode = "111"
            _RemoveHoldFromTicketResponseInfo.ErrorMessage = ex.Message
        Finally
            prams = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sends a Base64-encoded photo, its description and its original file name to the photo
    ''' procedure. Here 001 means an invalid file type, 002 a cancelled ticket and 003 a refused
    ''' action, which differs from the hold methods.
    ''' </summary>
    Public Sub AddPhoto()

        Dim prams(9) As SqlParameter

        prams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        prams(0).Value = _AddPhotoRequestInfo.intTicketID

        prams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        prams(1).Value = _AddPhotoRequestInfo.intAttendantID

        prams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        prams(2).Value = _AddPhotoRequestInfo.intStageID

        prams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        prams(3).Value = _AddPhotoRequestInfo.dtEventDateTime

        prams(4) = New SqlParameter("@intReasonID", SqlDbType.Int)
        prams(4).Value = IIf(_AddPhotoRequestInfo.intReasonID = 0, System.DBNull.Value, _AddPhotoRequestInfo.intReasonID)

        prams(5) = New SqlParameter("@bin_Attachment", SqlDbType.Image)
        ' binAttachment must not be Nothing, since Equals is called on it; an empty string sends
        ' NULL rather than an empty byte array.
        If _AddPhotoRequestInfo.binAttachment.Equals(String.Empty) Then
            prams(5).Value = Convert.DBNull
        Else
            ' Decoding happens before the Try, so a malformed Base64 string throws FormatException
            ' straight to the caller and leaves the response fields as they were.
            prams(5).Value = Convert.FromBase64String(_AddPhotoRequestInfo.binAttachment)
        End If


        prams(6) = New SqlParameter("@ntxt_TextDesc", SqlDbType.NText)
        prams(6).Value = _AddPhotoRequestInfo.ntxtTextDesc


        prams(7) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 500)
        ' An empty file name is sent as NULL; as with binAttachment, the value must not be Nothing
        ' because Equals is called on it.
        If (_AddPhotoRequestInfo.nvOriginalFileName.Equals(String.Empty)) Then
            prams(7).Value = Convert.DBNull
        Else
            prams(7).Value = _AddPhotoRequestInfo.nvOriginalFileName
        End If

        prams(8) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        prams(8).Value = _AddPhotoRequestInfo.nvLocaleID
        Try
            ' On success the procedure's scalar result is stored as the message with code 000, as
            ' in the hold methods.
            Dim result As String = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AttachedPhoto]", prams)
            _AddPhotoResponseInfo.ErrorCode = "000"
            _AddPhotoResponseInfo.ErrorMessage = result
        Catch ex As SqlException
            Dim iCode As String = ex.Message
            If iCode = "001" Then
                _AddPhotoResponseInfo.ErrorCode = "001"
                _AddPhotoResponseInfo.ErrorMessage = "WSInvalidFileType"
            ElseIf iCode = "002" Then
                _AddPhotoResponseInfo.ErrorCode = "002"
                _AddPhotoResponseInfo.ErrorMessage = "PCNCancelled"
            ElseIf iCode = "003" Then
                _AddPhotoResponseInfo.ErrorCode = "003"
                _AddPhotoResponseInfo.ErrorMessage = "ActionNotPermitted"

            Else
                _AddPhotoResponseInfo.ErrorCode = CStr(ex.Number)
                _AddPhotoResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _AddPhotoResponseInfo.ErrorCode = "111"
            _AddPhotoResponseInfo.ErrorMessage = ex.Message
        Finally
            prams = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same shape as AddPhoto, differing only in the procedure it calls and the message key
    ''' returned for code 001.
    ''' </summary>
    Public Sub AddAudio()

        Dim prams(9) As SqlParameter

        prams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        prams(0).Value = _AddAudioRequestInfo.intTicketID

        prams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        prams(1).Value = _AddAudioRequestInfo.intAttendantID

        prams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        prams(2).Value = _AddAudioRequestInfo.intStageID

        prams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        prams(3).Value = _AddAudioRequestInfo.dtEventDateTime

        prams(4) = New SqlParameter("@intReasonID", SqlDbType.Int)
        prams(4).Value = IIf(_AddAudioRequestInfo.intReasonID = 0, System.DBNull.Value, _AddAudioRequestInfo.intReasonID)

        prams(5) = New SqlParameter("@bin_Attachment", SqlDbType.Image)
        ' Same empty-to-NULL rule as AddPhoto, and the Base64 decode also runs outside the Try, so
        ' bad input throws to the caller.
        If _AddAudioRequestInfo.binAttachment.Equals(String.Empty) Then
            prams(5).Value = Convert.DBNull
        Else
            prams(5).Value = Convert.FromBase64String(_AddAudioRequestInfo.binAttachment)
        End If

        prams(6) = New SqlParameter("@ntxt_TextDesc", SqlDbType.NText)
        prams(6).Value = _AddAudioRequestInfo.ntxtTextDesc

        prams(7) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 500)
        If (_AddAudioRequestInfo.nvOriginalFileName.Equals(String.Empty)) Then
            prams(7).Value = Convert.DBNull
        Else
            prams(7).Value = _AddAudioRequestInfo.nvOriginalFileName
        End If

        prams(8) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        prams(8).Value = _AddAudioRequestInfo.nvLocaleID
        Try
            ' Uses the audio procedure, whose codes 001, 002 and 003 are mapped below in the same
            ' order as for photos.
            Dim result As String = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AttachedAudio]", prams)
            _AddAudioResponseInfo.ErrorCode = "000"
            _AddAudioResponseInfo.ErrorMessage = result
        Catch ex As SqlException
            Dim iCode As String = ex.Message
            If iCode = "001" Then
                _AddAudioResponseInfo.ErrorCode = "001"
                _AddAudioResponseInfo.ErrorMessage = "InvalidFIleTYpe"
            ElseIf iCode = "002" Then
                _AddAudioResponseInfo.ErrorCode = "002"
                _AddAudioResponseInfo.ErrorMessage = "PCNCancelled"
            ElseIf iCode = "003" Then
                _AddAudioResponseInfo.ErrorCode = "003"
                _AddAudioResponseInfo.ErrorMessage = "ActionNotPermitted"

            Else
                _AddAudioResponseInfo.ErrorCode = CStr(ex.Number)
                _AddAudioResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _AddAudioResponseInfo.ErrorCode = "111"
            _AddAudioResponseInfo.ErrorMessage = ex.Message
        Finally
            prams = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Takes no locale parameter and, unlike the other methods, maps codes 001, 002 and 100 to full
    ''' English sentences rather than to message keys.
    ''' </summary>
    Public Sub MarkInRepresentation()

        Dim prams(5) As SqlParameter

        prams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        prams(0).Value = _MarkInRepresentationRequestInfo.intAttendantId

        prams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        prams(1).Value = _MarkInRepresentationRequestInfo.intTicketID

        prams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        prams(2).Value = _MarkInRepresentationRequestInfo.intStageID

        prams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        prams(3).Value = _MarkInRepresentationRequestInfo.dtEventDateTime

        prams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        prams(4).Value = _MarkInRepresentationRequestInfo.strNotes

        prams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason of 0 is sent as NULL; any other reason ID is passed through unchanged.
        prams(5).Value = IIf(_MarkInRepresentationRequestInfo.intReasonID = 0, Convert.DBNull, _MarkInRepresentationRequestInfo.intReasonID)
        Try
            ' The scalar result becomes the success message under code 000.
            Dim result As String = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkInRepresentation]", prams)
            _MarkInRepresentationResponseInfo.ErrorCode = "000"
            _MarkInRepresentationResponseInfo.ErrorMessage = result
        Catch ex As SqlException
            Dim iCode As String = ex.Message
            If iCode = "001" Then
                _MarkInRepresentationResponseInfo.ErrorCode = "001"
                _MarkInRepresentationResponseInfo.ErrorMessage = "This PVT has been cancelled by another user, while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
            ElseIf iCode = "002" Then
                _MarkInRepresentationResponseInfo.ErrorCode = "002"
                _MarkInRepresentationResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
            ElseIf iCode = "100" Then
                _MarkInRepresentationResponseInfo.ErrorCode = "100"
                _MarkInRepresentationResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."

            Else
                _MarkInRepresentationResponseInfo.ErrorCode = CStr(ex.Number)
                _MarkInRepresentationResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _MarkInRepresentationResponseInfo.ErrorCode = "111"
            _MarkInRepresentationResponseInfo.ErrorMessage = ex.Message
        Finally
            prams = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sends a document with extra context to a generic procedure: source type, operation, event
    ''' description and type IDs, a description column and a status string. Its refusal messages are
    ''' built around a caller-supplied source type description.
    ''' </summary>
    Public Sub AddDocument()
        Dim prams(14) As SqlParameter

        prams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        prams(0).Value = _AddDocumentRequestInfo.intTicketID

        prams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        prams(1).Value = _AddDocumentRequestInfo.intAttendantID

        prams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' The document's text description is sent through the procedure's notes parameter.
        prams(2).Value = _AddDocumentRequestInfo.ntxtTextDesc


        prams(3) = New SqlParameter("@nvOriginalFileName", SqlDbType.NVarChar, 500)
        ' An empty original file name becomes NULL; the value must not be Nothing.
        If (_AddDocumentRequestInfo.nvOriginalFileName.Equals(String.Empty)) Then
            prams(3).Value = Convert.DBNull
        Else
            prams(3).Value = _AddDocumentRequestInfo.nvOriginalFileName
        End If

        prams(4) = New SqlParameter("@binAttachment", SqlDbType.Image)
        If _AddDocumentRequestInfo.binAttachment.Equals(String.Empty) Then
            prams(4).Value = Convert.DBNull
        Else
            ' The decode runs before the Try, so a malformed Base64 string throws FormatException
            ' to the caller without setting the response.
            prams(4).Value = Convert.FromBase64String(_AddDocumentRequestInfo.binAttachment)
        End If

        prams(5) = New SqlParameter("@intStageID", SqlDbType.Int)
        prams(5).Value = _AddDocumentRequestInfo.intStageID

        prams(6) = New SqlParameter("@bitPayment", SqlDbType.BigInt)
        ' bitPayment is sent as a BigInt parameter, so the request's value is converted to a
        ' 64-bit integer when the command runs.
        prams(6).Value = _AddDocumentRequestInfo.bitPayment

        prams(7) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason of 0 is sent as NULL, matching the other methods.
        prams(7).Value = IIf(_AddDocumentRequestInfo.intReasonID = 0, System.DBNull.Value, _AddDocumentRequestInfo.intReasonID)

        prams(8) = New SqlParameter("@intSourceType", SqlDbType.Int)
        prams(8).Value = _AddDocumentRequestInfo.intSourceType

        prams(9) = New SqlParameter("@intOperationID", SqlDbType.Int)
        prams(9).Value = _AddDocumentRequestInfo.intOperationID

        prams(10) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        prams(10).Value = _AddDocumentRequestInfo.strDescCol

        prams(11) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        prams(11).Value = _AddDocumentRequestInfo.intEventDescID

        prams(12) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        prams(12).Value = _AddDocumentRequestInfo.intEventTypeID

        prams(13) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        prams(13).Value = _AddDocumentRequestInfo.strStatus
        ' Read before the Try so the refusal messages can name the record type; a description of
        ' "PVT" produces "This PVT has been cancelled by another user...".
        Dim strSourceTypeDesc As String = _AddDocumentRequestInfo.nvSourceTypeDesc
        Try
            Dim result As String = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddDocumentGeneric]", prams)
            _AddDocumentResponseInfo.ErrorCode = "000"
            _AddDocumentResponseInfo.ErrorMessage = result
        Catch ex As SqlException
            Dim iCode As String = ex.Message
            If iCode = "001" Then
                _AddDocumentResponseInfo.ErrorCode = "001"
                ' For this procedure, code 001 means the uploaded file's type was rejected; the
                ' message lists the accepted extensions.
                _AddDocumentResponseInfo.ErrorMessage = "The file you have attempted to load is not in a form that torriZa can store. It should be file with the extension '.doc', '.txt', '.rtf','.eml' or '.pdf' only. It is not enough to rename the file. Please contact your system administrator for help in uploading this file, as it may need to be converted to an appropriate format."
            ElseIf iCode = "002" Then
                _AddDocumentResponseInfo.ErrorCode = "002"
                _AddDocumentResponseInfo.ErrorMessage = "This " & strSourceTypeDesc & " has been cancelled by another user, while you were setting up the action. This operation has been stopped. Please check the " & strSourceTypeDesc & " history to determine what action has been taken."
            ElseIf iCode = "003" Then
                _AddDocumentResponseInfo.ErrorCode = "003"
                _AddDocumentResponseInfo.ErrorMessage = "This action is not now permitted on this " & strSourceTypeDesc & " as another user has moved it into a state where this action is not permitted. Please check the " & strSourceTypeDesc & " history to determine what action has been taken."

            Else
                ' Any other SQL error keeps its server number as the code, as in the other
                ' methods.
                _AddDocumentResponseInfo.ErrorCode = CStr(ex.Number)
                _AddDocumentResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _AddDocumentResponseInfo.ErrorCode = "111"
            _AddDocumentResponseInfo.ErrorMessage = ex.Message
        Finally
            prams = Nothing
        End Try
    End Sub
End Class
End Namespace
