' Records a change of owner name and address against a ticket by calling one of three stored
' procedures, one per request type. Each method reads its inputs from a request-info field of the
' class and turns them into SqlParameter values. It then runs the procedure through
' SqlHelper.ExecuteScalar on BO_Common.strConnStr and writes the outcome into a matching
' response-info field as an ErrorCode and ErrorMessage pair. The caller must fill the request-info
' field before the call and read the response-info field after it, because errors raised during
' the call are caught and reported there rather than rethrown. "000" marks success, and
' ErrorMessage then carries the procedure's scalar result.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports torriZa.DAL
Imports System.Math
Imports torriZa.BO
Imports System.Web
Imports MDAConverter

Namespace BO

    Partial Public Class BO_TicketTMA2004 : Implements IDisposable

#Region " Field Member "

#End Region

#Region " Method Member "

        ''' <summary>
        ''' Sends the general change of name and address, and is the only one of the three that also
        ''' passes the previous details. It reads _ChangeOwnerAddressTMA2004RequestInfo and writes
        ''' _ChangeOwnerAddressTMA2004ResponseInfo. The response field is written to but not created
        ''' here, so it must already refer to an object.
        ''' </summary>
        Public Function ChangeOwnerAddressTMA2004() As Boolean
            ' Upper bound 14 gives fifteen slots, indices 0 to 14, and each one is filled below.
            ' The names must match the procedure's parameter names, because a stored procedure
            ' call binds parameters by name.
            Dim _SqlPrmts(14) As SqlParameter
            _SqlPrmts(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
            _SqlPrmts(0).Value = _ChangeOwnerAddressTMA2004RequestInfo.intTicketID
            _SqlPrmts(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            _SqlPrmts(1).Value = _ChangeOwnerAddressTMA2004RequestInfo.intAttendantID
            _SqlPrmts(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            _SqlPrmts(2).Value = _ChangeOwnerAddressTMA2004RequestInfo.strNotes
            _SqlPrmts(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            _SqlPrmts(3).Value = _ChangeOwnerAddressTMA2004RequestInfo.dtEventDateTime
            _SqlPrmts(4) = New SqlParameter("@intStageId", SqlDbType.Int)
            _SqlPrmts(4).Value = _ChangeOwnerAddressTMA2004RequestInfo.intStageID
            _SqlPrmts(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
            ' A reason ID of 0 means no reason and is sent as SQL NULL, while any other value,
            ' including a negative one, is passed through unchanged. IIf returns Object, which
            ' lets the same slot hold either DBNull.Value or the integer.
            _SqlPrmts(5).Value = IIf(_ChangeOwnerAddressTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.intReasonID)
            _SqlPrmts(6) = New SqlParameter("@strNewName", SqlDbType.NVarChar, 200)
            ' Null and empty strings both become SQL NULL, so the procedure cannot tell a blank
            ' field from a missing one. A string of spaces is not empty and is sent as it is. The
            ' same rule applies to every new address line, postcode and country below.
            _SqlPrmts(6).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressTMA2004RequestInfo.strNewName), DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.strNewName)
            _SqlPrmts(7) = New SqlParameter("@strNewAddress1", SqlDbType.NVarChar, 200)
            _SqlPrmts(7).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressTMA2004RequestInfo.strNewAddress1), DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.strNewAddress1)
            _SqlPrmts(8) = New SqlParameter("@strNewAddress2", SqlDbType.NVarChar, 200)
            _SqlPrmts(8).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressTMA2004RequestInfo.strNewAddress2), DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.strNewAddress2)
            _SqlPrmts(9) = New SqlParameter("@strNewAddress3", SqlDbType.NVarChar, 200)
            _SqlPrmts(9).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressTMA2004RequestInfo.strNewAddress3), DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.strNewAddress3)
            _SqlPrmts(10) = New SqlParameter("@strNewAddress4", SqlDbType.NVarChar, 200)
            _SqlPrmts(10).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressTMA2004RequestInfo.strNewAddress4), DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.strNewAddress4)
            _SqlPrmts(11) = New SqlParameter("@strNewAddress5", SqlDbType.NVarChar, 200)
            _SqlPrmts(11).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressTMA2004RequestInfo.strNewAddress5), DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.strNewAddress5)
            ' The postcode has the same 200-character size as the other new fields. The declared
            ' size caps what SqlClient sends for this variable-length type.
            _SqlPrmts(12) = New SqlParameter("@strNewPostcode", SqlDbType.NVarChar, 200)
            _SqlPrmts(12).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressTMA2004RequestInfo.strNewPostcode), DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.strNewPostcode)
            _SqlPrmts(13) = New SqlParameter("@strNewCountry", SqlDbType.NVarChar, 200)
            _SqlPrmts(13).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressTMA2004RequestInfo.strNewCountry), DBNull.Value, _ChangeOwnerAddressTMA2004RequestInfo.strNewCountry)
            ' Unlike the new fields, the old details are not mapped to NULL, so an empty string
            ' reaches the procedure as an empty string. The size of 1600 allows far more text than
            ' the 200 used for each new field.
            _SqlPrmts(14) = New SqlParameter("@strOldDetails", SqlDbType.NVarChar, 1600)
            _SqlPrmts(14).Value = _ChangeOwnerAddressTMA2004RequestInfo.strOldDetails

            Try
                Dim _value As String
                ' ExecuteScalar gives the first column of the first row the procedure produces,
                ' and CStr turns it into the text stored as the success message. A DBNull result
                ' would fail that conversion and be reported through the general handler with code
                ' 111.
                _value = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_ChangeOwnerAddressTMA2004]", _SqlPrmts))
                ' Both ErrorCode and ErrorMessage are set on every handled path through the Try.
                ' After the call, the response therefore holds the outcome of this attempt and not
                ' an earlier one.
                _ChangeOwnerAddressTMA2004ResponseInfo.ErrorCode = "000"
                _ChangeOwnerAddressTMA2004ResponseInfo.ErrorMessage = _value
            Catch ex As SqlException
                ' The procedure signals known business conditions by raising an error whose
                ' message text is exactly a three-digit code. The match is on the whole message,
                ' so text such as "001 " or a longer sentence falls to Case Else. Each known code
                ' has its raw text replaced by a message meant for the user.
                Select Case ex.Message
                    Case "002"
                        _ChangeOwnerAddressTMA2004ResponseInfo.ErrorCode = "002"
                        _ChangeOwnerAddressTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case "001"
                        _ChangeOwnerAddressTMA2004ResponseInfo.ErrorCode = "001"
                        _ChangeOwnerAddressTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                    Case "100"
                        _ChangeOwnerAddressTMA2004ResponseInfo.ErrorCode = "100"
                        _ChangeOwnerAddressTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Else
                        ' Unrecognised database errors report the SQL Server error number as the
                        ' code and keep the server's message. For example, an ad hoc error raised
                        ' with the text "003" would give ErrorCode 50000, the number SQL Server
                        ' uses for such messages, and ErrorMessage "003".
                        _ChangeOwnerAddressTMA2004ResponseInfo.ErrorCode = ex.Number
                        _ChangeOwnerAddressTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                ' Any failure that is not a SqlException, such as the CStr conversion above
                ' failing, is reported with the fixed code 111 and the exception's own message.
                _ChangeOwnerAddressTMA2004ResponseInfo.ErrorCode = "111"
                _ChangeOwnerAddressTMA2004ResponseInfo.ErrorMessage = ex.Message
            Finally
                ' Runs on success and on every caught error, dropping the local reference to the
                ' parameter array once the call is over.
                _SqlPrmts = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Follows the same flow as ChangeOwnerAddressTMA2004, but reads
        ''' _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo, writes
        ''' _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo and calls its own procedure. No
        ''' old details are passed, so the procedure receives only the new values.
        ''' </summary>
        Public Function ChangeOwnerAddressCCTVMovingContraventionTMA2004() As Boolean
            ' Upper bound 13 gives fourteen slots. These are the same first fourteen parameters as
            ' the general method, in the same order, without @strOldDetails.
            Dim _SqlPrmts(13) As SqlParameter
            _SqlPrmts(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
            _SqlPrmts(0).Value = _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.intTicketID
            _SqlPrmts(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            _SqlPrmts(1).Value = _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.intAttendantID
            _SqlPrmts(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            _SqlPrmts(2).Value = _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNotes
            _SqlPrmts(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            _SqlPrmts(3).Value = _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.dtEventDateTime
            _SqlPrmts(4) = New SqlParameter("@intStageId", SqlDbType.Int)
            _SqlPrmts(4).Value = _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.intStageID
            _SqlPrmts(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
            ' A request-info object whose reason was left at 0 therefore sends NULL, exactly as in
            ' the general method.
            _SqlPrmts(5).Value = IIf(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.intReasonID)
            _SqlPrmts(6) = New SqlParameter("@strNewName", SqlDbType.NVarChar, 200)
            _SqlPrmts(6).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewName), DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewName)
            _SqlPrmts(7) = New SqlParameter("@strNewAddress1", SqlDbType.NVarChar, 200)
            _SqlPrmts(7).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress1), DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress1)
            _SqlPrmts(8) = New SqlParameter("@strNewAddress2", SqlDbType.NVarChar, 200)
            _SqlPrmts(8).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress2), DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress2)
            _SqlPrmts(9) = New SqlParameter("@strNewAddress3", SqlDbType.NVarChar, 200)
            _SqlPrmts(9).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress3), DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress3)
            _SqlPrmts(10) = New SqlParameter("@strNewAddress4", SqlDbType.NVarChar, 200)
            _SqlPrmts(10).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress4), DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress4)
            _SqlPrmts(11) = New SqlParameter("@strNewAddress5", SqlDbType.NVarChar, 200)
            _SqlPrmts(11).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress5), DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewAddress5)
            _SqlPrmts(12) = New SqlParameter("@strNewPostcode", SqlDbType.NVarChar, 200)
            _SqlPrmts(12).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewPostcode), DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewPostcode)
            _SqlPrmts(13) = New SqlParameter("@strNewCountry", SqlDbType.NVarChar, 200)
            _SqlPrmts(13).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewCountry), DBNull.Value, _ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo.strNewCountry)

            Try
                Dim _value As String
                ' Only the procedure name differs from the general method's call. The connection
                ' string, parameter binding and error contract are the same.
                _value = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_ChangeOwnerAddressCCTVMovingContraTMA2004]", _SqlPrmts))
                _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorCode = "000"
                _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorMessage = _value
            Catch ex As SqlException
                ' The codes 002, 001 and 100 and their messages appear word for word in all three
                ' methods. A new code from any procedure needs a case in the method that calls it,
                ' or it surfaces through Case Else with the raw server message.
                Select Case ex.Message
                    Case "002"
                        _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorCode = "002"
                        _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case "001"
                        _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorCode = "001"
                        _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                    Case "100"
                        _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorCode = "100"
                        _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Else
                        ' This code comes from the error number, not the message, so it differs in
                        ' form from the three-character codes above.
                        _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorCode = ex.Number
                        _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                ' Code 111 is set only in these general handlers. A caller seeing it therefore
                ' knows the failure did not arrive as a SqlException.
                _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorCode = "111"
                _ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo.ErrorMessage = ex.Message
            Finally
                _SqlPrmts = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Mirrors the moving contravention method, but uses the bus lane request, response and
        ''' procedure. The fourteen parameters and their NULL rules are identical to that method.
        ''' </summary>
        Public Function ChangeOwnerAddressCCTVBusLaneTMA2004() As Boolean
            ' Upper bound 13 must grow if a parameter is added. Writing index 14 into this array
            ' would throw IndexOutOfRangeException before the procedure is ever called.
            Dim _SqlPrmts(13) As SqlParameter
            _SqlPrmts(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
            _SqlPrmts(0).Value = _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.intTicketID
            _SqlPrmts(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            _SqlPrmts(1).Value = _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.intAttendantID
            _SqlPrmts(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            _SqlPrmts(2).Value = _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNotes
            _SqlPrmts(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            _SqlPrmts(3).Value = _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.dtEventDateTime
            _SqlPrmts(4) = New SqlParameter("@intStageId", SqlDbType.Int)
            _SqlPrmts(4).Value = _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.intStageID
            _SqlPrmts(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
            ' The zero-to-NULL rule for the reason matches the other two methods, so the same
            ' request values reach each procedure in the same form.
            _SqlPrmts(5).Value = IIf(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.intReasonID)
            _SqlPrmts(6) = New SqlParameter("@strNewName", SqlDbType.NVarChar, 200)
            _SqlPrmts(6).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewName), DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewName)
            _SqlPrmts(7) = New SqlParameter("@strNewAddress1", SqlDbType.NVarChar, 200)
            _SqlPrmts(7).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress1), DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress1)
            _SqlPrmts(8) = New SqlParameter("@strNewAddress2", SqlDbType.NVarChar, 200)
            _SqlPrmts(8).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress2), DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress2)
            _SqlPrmts(9) = New SqlParameter("@strNewAddress3", SqlDbType.NVarChar, 200)
            _SqlPrmts(9).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress3), DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress3)
            _SqlPrmts(10) = New SqlParameter("@strNewAddress4", SqlDbType.NVarChar, 200)
            _SqlPrmts(10).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress4), DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress4)
            _SqlPrmts(11) = New SqlParameter("@strNewAddress5", SqlDbType.NVarChar, 200)
            _SqlPrmts(11).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress5), DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewAddress5)
            _SqlPrmts(12) = New SqlParameter("@strNewPostcode", SqlDbType.NVarChar, 200)
            _SqlPrmts(12).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewPostcode), DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewPostcode)
            _SqlPrmts(13) = New SqlParameter("@strNewCountry", SqlDbType.NVarChar, 200)
            ' Country is the last parameter for this procedure, and nothing here carries the
            ' previous owner details.
            _SqlPrmts(13).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewCountry), DBNull.Value, _ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo.strNewCountry)

            Try
                Dim _value As String
                ' If the procedure produces no rows, ExecuteScalar gives Nothing and CStr leaves
                ' the message as Nothing, while the code is still set to 000.
                _value = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_ChangeOwnerAddressCCTVBusLaneTMA2004]", _SqlPrmts))
                _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorCode = "000"
                _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorMessage = _value
            Catch ex As SqlException
                ' Because the match is on ex.Message rather than ex.Number, the procedure's raised
                ' text, not its error number, decides which user message is shown.
                Select Case ex.Message
                    Case "002"
                        _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorCode = "002"
                        _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                    Case "001"
                        _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorCode = "001"
                        _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                    Case "100"
                        _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorCode = "100"
                        _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                    Case Else
                        ' For an unknown error, the message stays the raw server text, so the user
                        ' sees whatever the procedure or SQL Server reported.
                        _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorCode = ex.Number
                        _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                ' A DBNull scalar failing CStr lands here, as does any other failure that is not a
                ' SqlException.
                _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorCode = "111"
                _ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorMessage = ex.Message
            Finally
                ' Clears the local array on every path, matching the other two methods.
                _SqlPrmts = Nothing
            End Try
        End Function

#End Region

    End Class

End Namespace
