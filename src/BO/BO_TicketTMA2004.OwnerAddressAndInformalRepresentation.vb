' Runs three ticket workflow actions against the database, and all three follow the same path. A
' request-info field supplies the values, which are packed into a SqlParameter array. A stored
' procedure is then run through SqlHelper.ExecuteScalar on the shared BO_Common.strConnStr
' connection string. The outcome is written as an ErrorCode and ErrorMessage pair into the
' matching response-info field, so each request field must be filled before its method is called
' and the response field read afterwards. Code 000 means success; 001, 002 and 100 are stage or
' concurrency refusals the procedure signals through the SQL error message; other SQL errors give
' their error number; any other exception gives 111.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_TicketTMA2004
    Implements IDisposable

    ''' <summary>
    ''' Records a new owner name and address for a CCTV parking enforcement ticket, reading only the
    ''' CCTV request field and writing only the CCTV response field, where callers find the outcome
    ''' in ErrorCode and ErrorMessage.
    ''' </summary>
    Public Function ChangeOwnerAddressCCTVParkingEnforcementTMA2004() As Boolean
        ' A bound of 13 gives fourteen slots, 0 to 13, one per procedure parameter; adding a
        ' parameter means raising the bound too, or the new index assignment throws
        ' IndexOutOfRangeException.
        Dim Params(13) As SqlParameter
        Params(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        ' The ticket id is passed as it stands; unlike the reason id, a zero here is not turned
        ' into NULL.
        Params(0).Value = _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.intTicketID
        Params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        Params(1).Value = _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.intAttendantID
        Params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' Notes are passed without the empty-to-NULL mapping used for the name and address parts,
        ' so an empty string reaches the procedure as an empty string.
        Params(2).Value = _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNotes
        Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        Params(3).Value = _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.dtEventDateTime
        Params(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        ' The procedure checks this stage, and the 001 and 100 refusals handled below come from
        ' that check.
        Params(4).Value = _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.intStageID
        Params(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason id of 0 means no reason and is sent as SQL NULL. IIf evaluates both branches
        ' and returns Object, which is harmless here because both are plain field reads. For
        ' example, 0 gives DBNull.Value and 7 gives 7.
        Params(5).Value = IIf(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.intReasonID)
        Params(6) = New SqlParameter("@strNewName", SqlDbType.NVarChar, 200)
        ' Each name and address part follows one rule: Nothing or an empty string is sent as SQL
        ' NULL, so the procedure cannot tell them apart, while a string of spaces is not empty and
        ' is sent unchanged. With Size 200, ADO.NET sends at most 200 characters of a longer
        ' value.
        Params(6).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewName), DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewName)
        Params(7) = New SqlParameter("@strNewAddress1", SqlDbType.NVarChar, 200)
        Params(7).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress1), DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress1)
        Params(8) = New SqlParameter("@strNewAddress2", SqlDbType.NVarChar, 200)
        Params(8).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress2), DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress2)
        Params(9) = New SqlParameter("@strNewAddress3", SqlDbType.NVarChar, 200)
        Params(9).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress3), DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress3)
        Params(10) = New SqlParameter("@strNewAddress4", SqlDbType.NVarChar, 200)
        Params(10).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress4), DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress4)
        Params(11) = New SqlParameter("@strNewAddress5", SqlDbType.NVarChar, 200)
        Params(11).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress5), DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewAddress5)
        Params(12) = New SqlParameter("@strNewPostcode", SqlDbType.NVarChar, 200)
        Params(12).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewPostcode), DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewPostcode)
        Params(13) = New SqlParameter("@strNewCountry", SqlDbType.NVarChar, 200)
        Params(13).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewCountry), DBNull.Value, _ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo.strNewCountry)

        Try
            ' The scalar the procedure returns is converted by CStr and becomes the success
            ' message. If that conversion throws, control goes to the general catch and the code
            ' is 111, not 000.
            Dim ReturnValue As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ChangeOwnerAddressCCTVParkingEnforcementTMA2004]", Params))
            ' Every path through this Try sets both ErrorCode and ErrorMessage, so a response
            ' object reused across calls never keeps a code from an earlier run.
            _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorCode = "000"
            _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorMessage = ReturnValue
        Catch sqlError As SqlException
            ' The procedure reports its own refusals by raising an error whose whole message is a
            ' three-digit code, so the tests below are exact string matches; a message with extra
            ' text or spacing falls through to the final branch.
            Dim strErr As String = sqlError.Message
            If strErr = "002" Then
                _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorCode = "002"
                ' A 002 means the ticket was cancelled by someone else between the user starting
                ' the action and this call.
                _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
            ElseIf strErr = "001" Then
                '   Invalid StageID 
                _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorCode = "001"
                ' A 001 means the ticket's current stage no longer allows this action, because
                ' another user moved it in the meantime.
                _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
            ElseIf strErr = "100" Then
                '   Not in Next Allowed Stage
                _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorCode = "100"
                ' A 100 means the stage the ticket would move into is not among the stages allowed
                ' to follow its current one.
                _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' For any other SQL error the code is the SQL Server error number as text, for
                ' example 1205 for a deadlock victim, and the server's message is passed through
                ' unchanged.
                _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorCode = CStr(sqlError.Number)
                _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorMessage = sqlError.Message
            End If
        Catch ex As Exception
            ' 111 covers every failure that is not a SqlException, such as an InvalidCastException
            ' from the CStr conversion above.
            _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorCode = "111"
            _ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo.ErrorMessage = ex.Message

        Finally
            ' Erase sets the local array to Nothing on success and failure alike; it does not
            ' touch the response fields already set.
            Erase Params
        End Try
    End Function

    ''' <summary>
    ''' Records a new owner name and address for a PCN that was not served. It follows the same
    ''' parameter building and error mapping as the CCTV variant, differing only in the request and
    ''' response fields and the procedure it calls.
    ''' </summary>
    Public Function ChangeOwnerAddressPCNNotServedTMA2004() As Boolean
        ' Fourteen slots, 0 to 13, match the fourteen parameter assignments below.
        Dim Params(13) As SqlParameter
        Params(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        Params(0).Value = _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.intTicketID
        Params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        Params(1).Value = _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.intAttendantID
        Params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        Params(2).Value = _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNotes
        Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        Params(3).Value = _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.dtEventDateTime
        Params(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        Params(4).Value = _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.intStageID
        Params(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' As in the CCTV variant, a reason id of 0 is sent as SQL NULL and any other value is sent
        ' as is.
        Params(5).Value = IIf(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.intReasonID)
        Params(6) = New SqlParameter("@strNewName", SqlDbType.NVarChar, 200)
        ' Nothing and empty strings both become SQL NULL here and in the address, postcode and
        ' country parts below.
        Params(6).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewName), DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewName)
        Params(7) = New SqlParameter("@strNewAddress1", SqlDbType.NVarChar, 200)
        Params(7).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress1), DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress1)
        Params(8) = New SqlParameter("@strNewAddress2", SqlDbType.NVarChar, 200)
        Params(8).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress2), DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress2)
        Params(9) = New SqlParameter("@strNewAddress3", SqlDbType.NVarChar, 200)
        Params(9).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress3), DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress3)
        Params(10) = New SqlParameter("@strNewAddress4", SqlDbType.NVarChar, 200)
        Params(10).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress4), DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress4)
        Params(11) = New SqlParameter("@strNewAddress5", SqlDbType.NVarChar, 200)
        Params(11).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress5), DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewAddress5)
        Params(12) = New SqlParameter("@strNewPostcode", SqlDbType.NVarChar, 200)
        Params(12).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewPostcode), DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewPostcode)
        Params(13) = New SqlParameter("@strNewCountry", SqlDbType.NVarChar, 200)
        Params(13).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewCountry), DBNull.Value, _ChangeOwnerAddressPCNNotServedTMA2004RequestInfo.strNewCountry)

        Try
            ' Only this procedure name and the request and response fields distinguish this call
            ' from the CCTV one.
            Dim ReturnValue As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ChangeOwnerAddressPCNNotServedTMA2004]", Params))
            _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorCode = "000"
            _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorMessage = ReturnValue
        Catch sqlError As SqlException
            ' The same exact-match mapping of 002, 001 and 100 applies, with identical user
            ' messages.
            Dim strErr As String = sqlError.Message
            If strErr = "002" Then
                _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorCode = "002"
                _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
            ElseIf strErr = "001" Then
                '   Invalid StageID 
                _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorCode = "001"
                _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
            ElseIf strErr = "100" Then
                '   Not in Next Allowed Stage
                _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorCode = "100"
                _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Unmatched SQL errors keep their numeric code, so the caller can tell them apart
                ' from the procedure's three-digit refusals.
                _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorCode = CStr(sqlError.Number)
                _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorMessage = sqlError.Message
            End If
        Catch ex As Exception
            ' Non-SQL failures are flattened to 111 with the exception's own message.
            _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorCode = "111"
            _ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorMessage = ex.Message

        Finally
            ' Runs whether or not the call threw.
            Erase Params
        End Try
    End Function

    ''' <summary>
    ''' Marks that an informal representation was received. It can optionally assign the ticket to a
    ''' user and record driver name and address details, and it passes fifteen parameters to its own
    ''' procedure.
    ''' </summary>
    Public Function MarkInformalRepresentationReceivedTMA2004() As Boolean
        ' A bound of 14 gives fifteen slots, one more than the owner-address methods, to make room
        ' for the assigned user.
        Dim Params(14) As SqlParameter
        Params(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        Params(0).Value = _MarkInformalRepresentationReceivedTMA2004RequestInfo.intTicketID
        Params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        Params(1).Value = _MarkInformalRepresentationReceivedTMA2004RequestInfo.intAttendantID
        Params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        Params(2).Value = _MarkInformalRepresentationReceivedTMA2004RequestInfo.strNotes
        Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        Params(3).Value = _MarkInformalRepresentationReceivedTMA2004RequestInfo.dtEventDateTime
        Params(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        Params(4).Value = _MarkInformalRepresentationReceivedTMA2004RequestInfo.intStageID
        Params(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        Params(5).Value = IIf(_MarkInformalRepresentationReceivedTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.intReasonID)
        Params(6) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' A user id of 0 means no assignment and is sent as SQL NULL, the same rule the reason id
        ' follows.
        Params(6).Value = IIf(_MarkInformalRepresentationReceivedTMA2004RequestInfo.intUserAssignedTo = 0, DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.intUserAssignedTo)
        Params(7) = New SqlParameter("@strDriverName", SqlDbType.NVarChar, 200)
        ' Driver name, address lines, postcode and country each become SQL NULL when Nothing or
        ' empty, so a representation without driver details sends all of them as NULL.
        Params(7).Value = IIf(String.IsNullOrEmpty(_MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverName), DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverName)
        Params(8) = New SqlParameter("@strDriverAddress1", SqlDbType.NVarChar, 200)
        Params(8).Value = IIf(String.IsNullOrEmpty(_MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress1), DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress1)
        Params(9) = New SqlParameter("@strDriverAddress2", SqlDbType.NVarChar, 200)
        Params(9).Value = IIf(String.IsNullOrEmpty(_MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress2), DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress2)
        Params(10) = New SqlParameter("@strDriverAddress3", SqlDbType.NVarChar, 200)
        Params(10).Value = IIf(String.IsNullOrEmpty(_MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress3), DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress3)
        Params(11) = New SqlParameter("@strDriverAddress4", SqlDbType.NVarChar, 200)
        Params(11).Value = IIf(String.IsNullOrEmpty(_MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress4), DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress4)
        Params(12) = New SqlParameter("@strDriverAddress5", SqlDbType.NVarChar, 200)
        Params(12).Value = IIf(String.IsNullOrEmpty(_MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress5), DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverAddress5)
        Params(13) = New SqlParameter("@strDriverPostcode", SqlDbType.NVarChar, 200)
        Params(13).Value = IIf(String.IsNullOrEmpty(_MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverPostcode), DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverPostcode)
        Params(14) = New SqlParameter("@strDriverCountry", SqlDbType.NVarChar, 200)
        Params(14).Value = IIf(String.IsNullOrEmpty(_MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverCountry), DBNull.Value, _MarkInformalRepresentationReceivedTMA2004RequestInfo.strDriverCountry)

        Try
            ' On success, the procedure's scalar result becomes the message stored with code 000.
            Dim ReturnValue As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkInformalRepresentationReceivedTMA2004]", Params))
            _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = "000"
            _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = ReturnValue
        Catch sqlError As SqlException
            Dim strErr As String = sqlError.Message
            ' This method has no 002 branch. A message of exactly 002 from this procedure
            ' therefore takes the final branch, giving the SQL error number as the code and the
            ' bare text 002 as the message.
            If strErr = "001" Then
                '   Invalid StageID 
                _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = "001"
                _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
            ElseIf strErr = "100" Then
                '   Not in Next Allowed Stage
                _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = "100"
                _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
            Else
                ' Any SQL error without a matched message is reported by its number, as in the
                ' other two methods.
                _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = CStr(sqlError.Number)
                _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = sqlError.Message
            End If
        Catch ex As Exception
            ' Covers non-SQL failures, including a failed conversion of the scalar result.
            _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorCode = "111"
            _MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Clears the local parameter array on every exit path.
            Erase Params
        End Try
    End Function

End Class
End Namespace
