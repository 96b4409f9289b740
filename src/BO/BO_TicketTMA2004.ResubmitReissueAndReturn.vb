' Carries out four ticket workflow actions (resubmitting to the licensing authority, reissuing,
' returning to the NTO and recording an appeal as not contested), each through its own stored
' procedure. Every action reads the matching request-info field of this class, builds a
' SqlParameter array from it, runs the procedure through SqlHelper.ExecuteScalar on
' BO_Common.strConnStr, and writes ErrorCode and ErrorMessage into the matching response-info
' field. Nothing is returned, so the caller must fill the request object before the call and read
' the response object after it. Success gives "000" with the procedure's scalar result as the
' message. A SqlException whose message is exactly a short code gets fixed user-facing text, other
' SQL errors keep their number, and other failures give "111".
Imports Microsoft.VisualBasic
Imports torriZa.DAL
Imports System.Data.SqlClient
Imports System.Data
Imports System.Configuration
Imports Enforcement.Common


Namespace BO
Partial Public Class BO_TicketTMA2004
    Implements IDisposable

#Region "Privite Members"
#End Region

    ''' <summary>
    ''' Sends seven values to GTKT_SP_ResubmitToLicensingAuthorityTMA2004. The array is built
    ''' outside the Try, so an exception while reading the request object reaches the caller and no
    ''' response code is set.
    ''' </summary>
    Public Sub ResubmitToLicensingAuthorityTMA2004()
        Dim sqlParam(6) As SqlParameter
        sqlParam(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParam(0).Value = _ResubmitToLicensingAuthorityTMA2004RequestInfo.intAttendantId
        sqlParam(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParam(1).Value = _ResubmitToLicensingAuthorityTMA2004RequestInfo.intTicketID
        sqlParam(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' A zero assigned user is sent as NULL rather than 0, so 0 cannot reach the procedure as a
        ' real user ID. For example, 0 becomes DBNull and 15 stays 15. IIf evaluates both branches
        ' and returns Object, which SqlParameter.Value accepts.
        sqlParam(2).Value = IIf(_ResubmitToLicensingAuthorityTMA2004RequestInfo.intUserAssignedTo = 0, Convert.DBNull, _ResubmitToLicensingAuthorityTMA2004RequestInfo.intUserAssignedTo)
        sqlParam(3) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParam(3).Value = _ResubmitToLicensingAuthorityTMA2004RequestInfo.intStageID
        sqlParam(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParam(4).Value = _ResubmitToLicensingAuthorityTMA2004RequestInfo.dtEventDateTime
        sqlParam(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' Notes are passed unchanged: an empty string stays empty and is not turned into NULL,
        ' unlike the two ID fields.
        sqlParam(5).Value = _ResubmitToLicensingAuthorityTMA2004RequestInfo.strNotes
        sqlParam(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Same zero-to-NULL rule as the assigned user: a reason ID of 0 is stored as NULL.
        sqlParam(6).Value = IIf(_ResubmitToLicensingAuthorityTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _ResubmitToLicensingAuthorityTMA2004RequestInfo.intReasonID)

        Try
            ' The scalar result is converted to String and later used as the success message. A
            ' failure during that conversion is caught by the general handler below and gives
            ' "111", not a SQL code.
            Dim s As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ResubmitToLicensingAuthorityTMA2004]", sqlParam)
            ' Reached only when the call returns without throwing, so "000" always pairs with the
            ' procedure's own result text.
            _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorCode = "000"
            _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorMessage = s

        Catch ex As SqlException
            ' The procedure reports business outcomes by raising an error whose whole message is a
            ' code. The comparison is exact, so text such as " 001" or "001: cancelled" falls
            ' through to the generic branch and is passed on raw.
            Dim strErrCode As String = ex.Message
            If strErrCode = "001" Then
                _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorCode = "001"
                _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user, while you were setting up the action. " _
                & "This operation has been stopped. Please check this PVT history to determine what action " _
                & "has been taken."
            ElseIf strErrCode = "002" Then
                _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorCode = "002"
                _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state" _
                & " where this action is not permitted." _
                & " Please check this PVT history to determine what action has been taken."
            ElseIf strErrCode = "100" Then
                _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorCode = "100"
                _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' For unmapped SQL errors the SQL Server error number replaces the three-character
                ' code, so ErrorCode is not always one of the fixed codes. For example, error 547
                ' gives "547" here.
                _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorCode = ex.Number
                _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' "111" covers any non-SQL exception thrown inside the Try, and its raw message is
            ' passed on.
            _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorCode = "111"
            _ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Clears only the local array reference. The request and response fields keep their
            ' values.
            sqlParam = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sends sixteen values to GTKT_SP_ReIssuePCNTMA2004, including owner name, address lines,
    ''' postcode and country for the reissued notice. Its code table differs from the other three
    ''' methods: "001" means another user moved the ticket, "002" means it is marked paid and "003"
    ''' means payments exist with a non-zero balance.
    ''' </summary>
    Public Sub ReIssuePCNTMA2004()
        Dim sqlParam(15) As SqlParameter
        sqlParam(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParam(0).Value = _ReIssuePCNTMA2004RequestInfo.intTicketID
        sqlParam(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParam(1).Value = _ReIssuePCNTMA2004RequestInfo.intAttendantID
        sqlParam(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParam(2).Value = _ReIssuePCNTMA2004RequestInfo.strNotes
        sqlParam(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL. Note that the request property is spelled intReasonId
        ' here.
        sqlParam(3).Value = IIf(_ReIssuePCNTMA2004RequestInfo.intReasonId = 0, Convert.DBNull, _ReIssuePCNTMA2004RequestInfo.intReasonId)
        sqlParam(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParam(4).Value = _ReIssuePCNTMA2004RequestInfo.dtEventDateTime
        sqlParam(5) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParam(5).Value = _ReIssuePCNTMA2004RequestInfo.intStageID
        sqlParam(6) = New SqlParameter("@nvOwnerName", SqlDbType.NVarChar, 200)
        ' IsNullOrEmpty sends both Nothing and "" as NULL, so unset owner fields cannot throw
        ' here. A value made only of spaces is not empty and is sent as is. Each owner parameter
        ' is declared NVarChar(200).
        sqlParam(6).Value = IIf(String.IsNullOrEmpty(_ReIssuePCNTMA2004RequestInfo.strOwnerName), DBNull.Value, _ReIssuePCNTMA2004RequestInfo.strOwnerName)
        sqlParam(7) = New SqlParameter("@nvOwnerAddress1", SqlDbType.NVarChar, 200)
        sqlParam(7).Value = IIf(String.IsNullOrEmpty(_ReIssuePCNTMA2004RequestInfo.strOwnerAddress1), DBNull.Value, _ReIssuePCNTMA2004RequestInfo.strOwnerAddress1)
        sqlParam(8) = New SqlParameter("@nvOwnerAddress2", SqlDbType.NVarChar, 200)
        sqlParam(8).Value = IIf(String.IsNullOrEmpty(_ReIssuePCNTMA2004RequestInfo.strOwnerAddress2), DBNull.Value, _ReIssuePCNTMA2004RequestInfo.strOwnerAddress2)
        sqlParam(9) = New SqlParameter("@nvOwnerAddress3", SqlDbType.NVarChar, 200)
        sqlParam(9).Value = IIf(String.IsNullOrEmpty(_ReIssuePCNTMA2004RequestInfo.strOwnerAddress3), DBNull.Value, _ReIssuePCNTMA2004RequestInfo.strOwnerAddress3)
        sqlParam(10) = New SqlParameter("@nvOwnerAddress4", SqlDbType.NVarChar, 200)
        sqlParam(10).Value = IIf(String.IsNullOrEmpty(_ReIssuePCNTMA2004RequestInfo.strOwnerAddress4), DBNull.Value, _ReIssuePCNTMA2004RequestInfo.strOwnerAddress4)
        sqlParam(11) = New SqlParameter("@nvOwnerAddress5", SqlDbType.NVarChar, 200)
        sqlParam(11).Value = IIf(String.IsNullOrEmpty(_ReIssuePCNTMA2004RequestInfo.strOwnerAddress5), DBNull.Value, _ReIssuePCNTMA2004RequestInfo.strOwnerAddress5)
        sqlParam(12) = New SqlParameter("@nvOwnerPostcode", SqlDbType.NVarChar, 200)
        sqlParam(12).Value = IIf(String.IsNullOrEmpty(_ReIssuePCNTMA2004RequestInfo.strOwnerPostcode), DBNull.Value, _ReIssuePCNTMA2004RequestInfo.strOwnerPostcode)
        sqlParam(13) = New SqlParameter("@nvOwnerCountry", SqlDbType.NVarChar, 200)
        sqlParam(13).Value = IIf(String.IsNullOrEmpty(_ReIssuePCNTMA2004RequestInfo.strOwnerCountry), DBNull.Value, _ReIssuePCNTMA2004RequestInfo.strOwnerCountry)
        sqlParam(14) = New SqlParameter("@intCategoryID", SqlDbType.Int)
        ' The category ID has no zero-to-NULL rule and is sent as 0 when unset.
        sqlParam(14).Value = _ReIssuePCNTMA2004RequestInfo.intCategoryID
        sqlParam(15) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        ' The locale is read through the ReIssuePCNTMA2004RequestInfo property, not the backing
        ' field the other lines use, and is sent without a NULL check.
        sqlParam(15).Value = Me.ReIssuePCNTMA2004RequestInfo.nvLocaleID
        Try
            ' Same ExecuteScalar pattern as the other actions. Only the procedure name and the
            ' response field differ.
            Dim s As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReIssuePCNTMA2004]", sqlParam)
            _ReIssuePCNTMA2004ResponseInfo.ErrorCode = "000"
            _ReIssuePCNTMA2004ResponseInfo.ErrorMessage = s

        Catch ex As SqlException

            ' The same exact-match rule applies, but each code has the meaning this method's texts
            ' give it, so copying a branch from another method can change its meaning.
            Dim strErrCode As String = ex.Message
            If strErrCode = "001" Then
                _ReIssuePCNTMA2004ResponseInfo.ErrorCode = "001"
                _ReIssuePCNTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state" _
                & " where this action is not permitted." _
                & " Please check this PVT history to determine what action has been taken."
            ElseIf strErrCode = "002" Then
                ' "002" here means the ticket has been marked paid, not the state-change meaning
                ' that "002" has in the other three methods.
                _ReIssuePCNTMA2004ResponseInfo.ErrorCode = "002"
                _ReIssuePCNTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as it has been marked as 'paid'." _
                    & " If this PVT was not paid at the start of this session, another user may have marked it as" _
                    & " paid while you have been setting up the page. Please check the events of this PVT to check" _
                    & " what has occurred, and contact the user and your administrator to agree corrective action," _
                    & " if required."
            ElseIf strErrCode = "003" Then
                ' "003" is used only by this method. It means the net total of payments and
                ' refunds for the ticket is not zero.
                _ReIssuePCNTMA2004ResponseInfo.ErrorCode = "003"
                _ReIssuePCNTMA2004ResponseInfo.ErrorMessage = "This action is not permitted on this PVT as payments exist for this PVT, and their cumulative balance" _
                    & " (of refunds and payments)" _
                    & " is not zero. You may wish to refund this PVT further to correct this, or contact your System Administrator."
            ElseIf strErrCode = "100" Then
                ' "100" has the same meaning in all four methods: the target stage is not among
                ' the allowed next stages.
                _ReIssuePCNTMA2004ResponseInfo.ErrorCode = "100"
                _ReIssuePCNTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Unmapped SQL errors keep their numeric error number, as in the other methods.
                _ReIssuePCNTMA2004ResponseInfo.ErrorCode = ex.Number
                _ReIssuePCNTMA2004ResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _ReIssuePCNTMA2004ResponseInfo.ErrorCode = "111"
            _ReIssuePCNTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParam = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sends fifteen values to GTKT_SP_ReturnToNTOTMA2004, including updated owner details and an
    ''' additional charge. Owner parameters are declared NVarChar(100), half the size used by the
    ''' reissue action.
    ''' </summary>
    Public Sub ReturnToNTOTMA2004()
        Dim sqlParam(14) As SqlParameter
        sqlParam(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParam(0).Value = _ReturnToNTOTMA2004RequestInfo.intAttendantId
        sqlParam(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParam(1).Value = _ReturnToNTOTMA2004RequestInfo.intTicketID
        sqlParam(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParam(2).Value = _ReturnToNTOTMA2004RequestInfo.intStageID
        sqlParam(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParam(3).Value = _ReturnToNTOTMA2004RequestInfo.dtEventDateTime
        sqlParam(4) = New SqlParameter("@nvOwnerName", SqlDbType.NVarChar, 100)
        ' Every owner field must be non-Nothing. Equals is called on the value itself, and because
        ' the array is built outside the Try, a NullReferenceException would reach the caller with
        ' no response code set. Only an exact "" becomes NULL. For example, "" gives DBNull while
        ' " " is sent as a single space.
        sqlParam(4).Value = IIf(_ReturnToNTOTMA2004RequestInfo.nvOwnerName.Equals(String.Empty), Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.nvOwnerName)
        sqlParam(5) = New SqlParameter("@nvOwnerAddress1", SqlDbType.NVarChar, 100)
        sqlParam(5).Value = IIf(_ReturnToNTOTMA2004RequestInfo.nvOwnerAddress1.Equals(String.Empty), Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.nvOwnerAddress1)
        sqlParam(6) = New SqlParameter("@nvOwnerAddress2", SqlDbType.NVarChar, 100)
        sqlParam(6).Value = IIf(_ReturnToNTOTMA2004RequestInfo.nvOwnerAddress2.Equals(String.Empty), Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.nvOwnerAddress2)
        sqlParam(7) = New SqlParameter("@nvOwnerAddress3", SqlDbType.NVarChar, 100)
        sqlParam(7).Value = IIf(_ReturnToNTOTMA2004RequestInfo.nvOwnerAddress3.Equals(String.Empty), Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.nvOwnerAddress3)
        sqlParam(8) = New SqlParameter("@nvOwnerAddress4", SqlDbType.NVarChar, 100)
        sqlParam(8).Value = IIf(_ReturnToNTOTMA2004RequestInfo.nvOwnerAddress4.Equals(String.Empty), Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.nvOwnerAddress4)
        sqlParam(9) = New SqlParameter("@nvOwnerAddress5", SqlDbType.NVarChar, 100)
        sqlParam(9).Value = IIf(_ReturnToNTOTMA2004RequestInfo.nvOwnerAddress5.Equals(String.Empty), Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.nvOwnerAddress5)
        sqlParam(10) = New SqlParameter("@nvOwnerPostCode", SqlDbType.NVarChar, 100)
        sqlParam(10).Value = IIf(_ReturnToNTOTMA2004RequestInfo.nvOwnerPostCode.Equals(String.Empty), Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.nvOwnerPostCode)
        sqlParam(11) = New SqlParameter("@nvOwnerCountry", SqlDbType.NVarChar, 100)
        sqlParam(11).Value = IIf(_ReturnToNTOTMA2004RequestInfo.nvOwnerCountry.Equals(String.Empty), Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.nvOwnerCountry)
        sqlParam(12) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' Notes go through unchanged, as in the other actions.
        sqlParam(12).Value = _ReturnToNTOTMA2004RequestInfo.strNotes
        sqlParam(13) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A zero reason ID becomes NULL, matching the other three methods.
        sqlParam(13).Value = IIf(_ReturnToNTOTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _ReturnToNTOTMA2004RequestInfo.intReasonID)
        sqlParam(14) = New SqlParameter("@monAdditionalCharge", SqlDbType.Money)
        ' The additional charge has no NULL rule, so an unset charge is sent as the request's
        ' default value and a zero charge is sent as 0.
        sqlParam(14).Value = _ReturnToNTOTMA2004RequestInfo.monAdditionalCharge
        Try
            ' The procedure's scalar result becomes the success message, as in the other actions.
            Dim s As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReturnToNTOTMA2004]", sqlParam)
            _ReturnToNTOTMA2004ResponseInfo.ErrorCode = "000"
            _ReturnToNTOTMA2004ResponseInfo.ErrorMessage = s
        Catch ex As SqlException

            ' Uses the same three-code table as the resubmit action: "001" cancelled, "002" state
            ' changed, "100" stage not allowed.
            Dim strErrCode As String = ex.Message
            If strErrCode = "001" Then
                _ReturnToNTOTMA2004ResponseInfo.ErrorCode = "001"
                _ReturnToNTOTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user, while you were setting up the action. " _
                & "This operation has been stopped. Please check this PVT history to determine what action " _
                & "has been taken."
            ElseIf strErrCode = "002" Then
                _ReturnToNTOTMA2004ResponseInfo.ErrorCode = "002"
                _ReturnToNTOTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state" _
                & " where this action is not permitted." _
                & " Please check this PVT history to determine what action has been taken."
            ElseIf strErrCode = "100" Then
                _ReturnToNTOTMA2004ResponseInfo.ErrorCode = "100"
                _ReturnToNTOTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Unmapped SQL errors keep their numeric error number and raw message.
                _ReturnToNTOTMA2004ResponseInfo.ErrorCode = ex.Number
                _ReturnToNTOTMA2004ResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            ' Non-SQL failures inside the Try give "111".
            _ReturnToNTOTMA2004ResponseInfo.ErrorCode = "111"
            _ReturnToNTOTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParam = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sends six values to GTKT_SP_AppealNotContestedTMA2004. These are the resubmit action's
    ''' values without the assigned user, and the same codes are mapped.
    ''' </summary>
    Public Sub AppealNotContestedTMA2004()
        Dim sqlParam(5) As SqlParameter
        sqlParam(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParam(0).Value = _AppealNotContestedTMA2004RequestInfo.intAttendantId
        sqlParam(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParam(1).Value = _AppealNotContestedTMA2004RequestInfo.intTicketID
        sqlParam(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParam(2).Value = _AppealNotContestedTMA2004RequestInfo.intStageID
        sqlParam(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParam(3).Value = _AppealNotContestedTMA2004RequestInfo.dtEventDateTime
        sqlParam(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParam(4).Value = _AppealNotContestedTMA2004RequestInfo.strNotes
        sqlParam(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL.
        sqlParam(5).Value = IIf(_AppealNotContestedTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _AppealNotContestedTMA2004RequestInfo.intReasonID)

        Try
            ' Only an error-free return reaches the "000" assignment below.
            Dim s As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AppealNotContestedTMA2004]", sqlParam)
            _AppealNotContestedTMA2004ResponseInfo.ErrorCode = "000"
            _AppealNotContestedTMA2004ResponseInfo.ErrorMessage = s
        Catch ex As SqlException
            Dim strErrCode As String = ex.Message
            ' The branches test "001", "100", then "002". Because each test is an exact string
            ' match, the order does not change which branch runs.
            If strErrCode = "001" Then
                _AppealNotContestedTMA2004ResponseInfo.ErrorCode = "001"
                _AppealNotContestedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. " _
                & "This operation has been stopped. Please check this PVT history to determine what action " _
                & "has been taken."
            ElseIf strErrCode = "100" Then
                _AppealNotContestedTMA2004ResponseInfo.ErrorCode = "100"
                _AppealNotContestedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            ElseIf strErrCode = "002" Then
                _AppealNotContestedTMA2004ResponseInfo.ErrorCode = "002"
                _AppealNotContestedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state" _
                & " where this action is not permitted." _
                & " Please check this PVT history to determine what action has been taken."
            Else
                ' Any other SQL error falls back to its number and message.
                _AppealNotContestedTMA2004ResponseInfo.ErrorCode = ex.Number
                _AppealNotContestedTMA2004ResponseInfo.ErrorMessage = ex.Message
            End If
        Catch ex As Exception
            _AppealNotContestedTMA2004ResponseInfo.ErrorCode = "111"
            _AppealNotContestedTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Clears only the local array reference, as in the other actions.
            sqlParam = Nothing
        End Try
    End Sub
End Class
End Namespace
