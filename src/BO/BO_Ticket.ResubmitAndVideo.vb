' Records two ticket actions: a resubmission to the licensing authority and the attachment of a
' video. Each method copies fields from its request-info object into SqlParameters, runs one
' stored procedure through ExecuteScalar on BO_Common.strConnStr, and writes the outcome into its
' response-info object instead of throwing. Success stores "000" with the scalar result as the
' message. SQL errors whose message is exactly a known code become fixed messages, other SQL
' errors pass through their number and text, and any other exception inside the Try becomes "111".
' Callers fill the request object first and read the response object afterwards.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL.SqlHelper

Namespace BO

    Partial Public Class BO_Ticket
        Implements IDisposable

        Public Sub ResubmitToLicensingAuthority()

            ' The upper bound is 6, so the array has seven slots, and each of them is filled
            ' below.
            Dim spParams(6) As SqlParameter

            spParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            spParams(0).Value = _ResubmitToLicensingAuthorityRequestInfo.intAttendantId

            spParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            spParams(1).Value = _ResubmitToLicensingAuthorityRequestInfo.intTicketID

            spParams(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
            ' Zero means no assignee and is sent as NULL. For example, 0 becomes DBNull, while 5
            ' is sent as 5. IIf evaluates both branches and returns Object.
            spParams(2).Value = IIf(_ResubmitToLicensingAuthorityRequestInfo.intUserAssignedTo = 0, Convert.DBNull, _ResubmitToLicensingAuthorityRequestInfo.intUserAssignedTo)

            spParams(3) = New SqlParameter("@intStageID", SqlDbType.Int)
            spParams(3).Value = _ResubmitToLicensingAuthorityRequestInfo.intStageID

            spParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            spParams(4).Value = _ResubmitToLicensingAuthorityRequestInfo.dtEventDateTime

            spParams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
            spParams(5).Value = _ResubmitToLicensingAuthorityRequestInfo.strNotes

            spParams(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' As with the assignee, a reason of 0 is stored as NULL rather than as reason 0.
            spParams(6).Value = IIf(_ResubmitToLicensingAuthorityRequestInfo.intReasonID = 0, Convert.DBNull, _ResubmitToLicensingAuthorityRequestInfo.intReasonID)

            Try

                ' The procedure's single scalar result is converted to String. On success it is
                ' returned to the caller through ErrorMessage, not through a separate field.
                Dim AssignTicketID As String = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ResubmitToLicensingAuthority]", spParams)

                _ResubmitToLicensingAuthorityResponseInfo.ErrorCode = "000"
                _ResubmitToLicensingAuthorityResponseInfo.ErrorMessage = AssignTicketID

            Catch ex As SqlException
                Dim strErrorMessage As String = ex.Message

                ' The procedure reports race conditions by raising an error whose whole message is
                ' a code. The match is exact, so any extra text around "001" falls through to the
                ' final branch.
                If strErrorMessage = "001" Then
                    _ResubmitToLicensingAuthorityResponseInfo.ErrorCode = "001"
                    _ResubmitToLicensingAuthorityResponseInfo.ErrorMessage = "This PVT has been cancelled by another user, while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                ElseIf strErrorMessage = "002" Then
                    _ResubmitToLicensingAuthorityResponseInfo.ErrorCode = "002"
                    _ResubmitToLicensingAuthorityResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                ElseIf strErrorMessage = "100" Then
                    _ResubmitToLicensingAuthorityResponseInfo.ErrorCode = "100"
                    _ResubmitToLicensingAuthorityResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Else
                    ' Unrecognised SQL errors keep the server's error number as the code, for
                    ' example 2627, so callers can tell them apart from the fixed codes.
                    _ResubmitToLicensingAuthorityResponseInfo.ErrorCode = ex.Number
                    _ResubmitToLicensingAuthorityResponseInfo.ErrorMessage = ex.Message
                End If

            Catch ex As Exception

                ' "111" covers any non-SQL exception raised inside the Try, such as a connection
                ' or conversion failure during ExecuteScalar.
                _ResubmitToLicensingAuthorityResponseInfo.ErrorCode = "111"
                _ResubmitToLicensingAuthorityResponseInfo.ErrorMessage = ex.Message

            Finally
                spParams = Nothing
            End Try

        End Sub

        Public Sub AddVideo()

            Dim spParams(9) As SqlParameter

            spParams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
            spParams(0).Value = _AddVideoRequestInfo.intTicketID

            spParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            spParams(1).Value = _AddVideoRequestInfo.intAttendantID

            spParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            spParams(2).Value = _AddVideoRequestInfo.intStageID

            spParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            spParams(3).Value = _AddVideoRequestInfo.dtEventDateTime

            spParams(4) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' DBNull.Value and Convert.DBNull are the same value, so a reason of 0 again becomes
            ' NULL.
            spParams(4).Value = IIf(_AddVideoRequestInfo.intReasonID = 0, DBNull.Value, _AddVideoRequestInfo.intReasonID)

            spParams(5) = New SqlParameter("@bin_Attachment", SqlDbType.Image)
            ' An empty string means no attachment. Otherwise the text must be Base64 and is
            ' decoded to bytes here, before the Try. A malformed string therefore raises
            ' FormatException to the caller, and a Nothing value raises NullReferenceException
            ' from Equals, rather than producing a "111" response.
            If _AddVideoRequestInfo.binAttachment.Equals(String.Empty) Then
                spParams(5).Value = Convert.DBNull
            Else
                spParams(5).Value = Convert.FromBase64String(_AddVideoRequestInfo.binAttachment)
            End If

            spParams(6) = New SqlParameter("@ntxt_TextDesc", SqlDbType.NText)
            spParams(6).Value = _AddVideoRequestInfo.ntxtTextDesc

            ' File names are limited to 500 characters, and an empty name is sent as NULL.
            spParams(7) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 500)
            If _AddVideoRequestInfo.nvOriginalFileName.Equals(String.Empty) Then
                spParams(7).Value = Convert.DBNull
            Else
                spParams(7).Value = _AddVideoRequestInfo.nvOriginalFileName
            End If

            spParams(8) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            ' The locale is passed unchanged into a 10-character parameter.
            spParams(8).Value = _AddVideoRequestInfo.nvLocaleID

            Try

                Dim AssignTicketID As String = ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AttachedVideo]", spParams)

                _AddVideoResponseInfo.ErrorCode = "000"
                _AddVideoResponseInfo.ErrorMessage = AssignTicketID

            Catch ex As SqlException
                Dim strErrorMessage As String = ex.Message

                ' This procedure uses its own code numbering and maps codes to short keys rather
                ' than sentences. For example, "002" here means "PCNCancelled", while in the
                ' resubmit path "002" meant a state change by another user.
                If strErrorMessage = "001" Then
                    _AddVideoResponseInfo.ErrorCode = "001"
                    _AddVideoResponseInfo.ErrorMessage = "InvalidVideoFile"
                ElseIf strErrorMessage = "002" Then
                    _AddVideoResponseInfo.ErrorCode = "002"
                    _AddVideoResponseInfo.ErrorMessage = "PCNCancelled"
                ElseIf strErrorMessage = "003" Then
                    _AddVideoResponseInfo.ErrorCode = "003"
                    _AddVideoResponseInfo.ErrorMessage = "ActionNotPermitted"
                Else
                    _AddVideoResponseInfo.ErrorCode = ex.Number
                    _AddVideoResponseInfo.ErrorMessage = ex.Message
                End If

            Catch ex As Exception

                _AddVideoResponseInfo.ErrorCode = "111"
                _AddVideoResponseInfo.ErrorMessage = ex.Message

            Finally
                spParams = Nothing
            End Try

        End Sub

    End Class

End Namespace
