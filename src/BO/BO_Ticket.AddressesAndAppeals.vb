' Records address changes and appeal outcomes against a ticket by passing values from the class's
' request info fields to stored procedures, then reporting the outcome through matching response
' info fields. Each public method reads one request field, builds a fixed array of SQL parameters,
' runs one stored procedure through SqlHelper.ExecuteScalar on the shared BO_Common connection
' string, and writes an error code and message into its response field. A caller must fill the
' request field before the call and read the response field afterwards. Code "000" marks success,
' "111" marks a failure that is not a SqlException, and SQL failures are mapped by their message
' text.
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

    ''' <summary>
    ''' Runs GTKT_SP_ChangeOwnerAddress with the ticket, attendant, stage, reason, new name and
    ''' address, and old details from _ChangeOwnerAddressRequestInfo. The outcome reaches the caller
    ''' through _ChangeOwnerAddressResponseInfo, which is written on every path through the Try
    ''' block.
    ''' </summary>
    Public Function ChangeOwnerAddress() As Boolean
        ' Params(15) declares sixteen slots, indexes 0 to 15, and the whole array is passed to the
        ' procedure, so every slot must be filled before the call; adding a parameter means
        ' raising this bound as well.
        Dim Params(15) As SqlParameter
        Params(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        Params(0).Value = _ChangeOwnerAddressRequestInfo.intTicketID
        Params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        Params(1).Value = _ChangeOwnerAddressRequestInfo.intAttendantID
        Params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        Params(2).Value = _ChangeOwnerAddressRequestInfo.strNotes
        Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        Params(3).Value = _ChangeOwnerAddressRequestInfo.dtEventDateTime
        Params(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        Params(4).Value = _ChangeOwnerAddressRequestInfo.intStageID
        Params(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason id of 0 means no reason was chosen and is sent as NULL. For example,
        ' intReasonID = 0 gives DBNull.Value, while intReasonID = 7 sends 7.
        Params(5).Value = IIf(_ChangeOwnerAddressRequestInfo.intReasonID = 0, DBNull.Value, _ChangeOwnerAddressRequestInfo.intReasonID)

        ' Each new name, address line, postcode and country is sent as NULL when it is Nothing or
        ' an empty string, so the procedure never sees "" for a blank line. A value such as "12
        ' High Street" is sent as written, within the declared 200-character size.
        Params(6) = New SqlParameter("@strNewName", SqlDbType.NVarChar, 200)
        Params(6).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressRequestInfo.strNewName), DBNull.Value, _ChangeOwnerAddressRequestInfo.strNewName)
        Params(7) = New SqlParameter("@strNewAddress1", SqlDbType.NVarChar, 200)
        Params(7).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressRequestInfo.strNewAddress1), DBNull.Value, _ChangeOwnerAddressRequestInfo.strNewAddress1)
        Params(8) = New SqlParameter("@strNewAddress2", SqlDbType.NVarChar, 200)
        Params(8).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressRequestInfo.strNewAddress2), DBNull.Value, _ChangeOwnerAddressRequestInfo.strNewAddress2)
        Params(9) = New SqlParameter("@strNewAddress3", SqlDbType.NVarChar, 200)
        Params(9).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressRequestInfo.strNewAddress3), DBNull.Value, _ChangeOwnerAddressRequestInfo.strNewAddress3)
        Params(10) = New SqlParameter("@strNewAddress4", SqlDbType.NVarChar, 200)
        Params(10).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressRequestInfo.strNewAddress4), DBNull.Value, _ChangeOwnerAddressRequestInfo.strNewAddress4)
        Params(11) = New SqlParameter("@strNewAddress5", SqlDbType.NVarChar, 200)
        Params(11).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressRequestInfo.strNewAddress5), DBNull.Value, _ChangeOwnerAddressRequestInfo.strNewAddress5)
        Params(12) = New SqlParameter("@strNewPostcode", SqlDbType.NVarChar, 200)
        Params(12).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressRequestInfo.strNewPostcode), DBNull.Value, _ChangeOwnerAddressRequestInfo.strNewPostcode)
        Params(13) = New SqlParameter("@strNewCountry", SqlDbType.NVarChar, 200)
        Params(13).Value = IIf(String.IsNullOrEmpty(_ChangeOwnerAddressRequestInfo.strNewCountry), DBNull.Value, _ChangeOwnerAddressRequestInfo.strNewCountry)
        ' Old details and notes are passed as they are, with no NULL mapping, so an empty string
        ' reaches the procedure as an empty string rather than NULL.
        Params(14) = New SqlParameter("@strOldDetails", SqlDbType.NVarChar, 1600)
        Params(14).Value = _ChangeOwnerAddressRequestInfo.strOldDetails
        ' The operation id is part of this procedure's signature only; the driver or
        ' correspondence method uses the last slot for its XML text instead.
        Params(15) = New SqlParameter("@intOperationID", SqlDbType.Int)
        Params(15).Value = _ChangeOwnerAddressRequestInfo.intOperationID

        Try
            ' ExecuteScalar yields the first column of the first row of the procedure's result,
            ' and that value is kept as the message text for the success case.
            Dim strErrorMessage As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ChangeOwnerAddress]", Params)
            ' "000" is set whenever the procedure returns without raising an error, whatever text
            ' it returned.
            _ChangeOwnerAddressResponseInfo.ErrorCode = "000"
            _ChangeOwnerAddressResponseInfo.ErrorMessage = strErrorMessage
        Catch ex As SqlException
            ' The procedure signals known outcomes by raising an error whose message is exactly a
            ' three-character code. The match is on the whole message, so a message with any extra
            ' text falls through to Case Else.
            Select Case ex.Message
                ' In the two address methods "002" is the cancelled case and "001" the
                ' state-changed case; the appeal methods below pair these codes the other way
                ' round, so code meaning depends on which method set it.
                Case "002"
                    _ChangeOwnerAddressResponseInfo.ErrorCode = "002"
                    _ChangeOwnerAddressResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "001"
                    _ChangeOwnerAddressResponseInfo.ErrorCode = "001"
                    _ChangeOwnerAddressResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                ' "100" reports that the target stage is not among the next allowed stages for the
                ' ticket's current stage.
                Case "100"
                    _ChangeOwnerAddressResponseInfo.ErrorCode = "100"
                    _ChangeOwnerAddressResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                ' Any other SQL error is passed through with the server's error number as the code
                ' and its own text as the message.
                Case Else
                    _ChangeOwnerAddressResponseInfo.ErrorCode = ex.Number
                    _ChangeOwnerAddressResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            ' Failures that are not a SqlException, such as a bad connection string or a failed
            ' conversion of the scalar result, are reported as "111" with the exception's text.
            _ChangeOwnerAddressResponseInfo.ErrorCode = "111"
            _ChangeOwnerAddressResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Being in Finally, this runs on success and on both failure paths, releasing the
            ' local reference to the parameter array.
            Erase Params
        End Try
    End Function

    ''' <summary>
    ''' Same flow as ChangeOwnerAddress, but it calls GTKT_SP_ChangeDriverOrCorrespondenceAddress,
    ''' reads _ChangeDriverOrCorrespondenceAddressRequestInfo, writes
    ''' _ChangeDriverOrCorrespondenceAddressResponseInfo, and sends XML additional info in the last
    ''' slot in place of an operation id.
    ''' </summary>
    Public Function ChangeDriverOrCorrespondenceAddress() As Boolean
        Dim Params(15) As SqlParameter
        Params(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        Params(0).Value = _ChangeDriverOrCorrespondenceAddressRequestInfo.intTicketID
        Params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        Params(1).Value = _ChangeDriverOrCorrespondenceAddressRequestInfo.intAttendantID
        Params(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        Params(2).Value = _ChangeDriverOrCorrespondenceAddressRequestInfo.strNotes
        Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        Params(3).Value = _ChangeDriverOrCorrespondenceAddressRequestInfo.dtEventDateTime
        Params(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        Params(4).Value = _ChangeDriverOrCorrespondenceAddressRequestInfo.intStageID
        Params(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' As in the owner method, reason id 0 is sent as NULL and any other value as given.
        Params(5).Value = IIf(_ChangeDriverOrCorrespondenceAddressRequestInfo.intReasonID = 0, DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.intReasonID)

        ' Blank name and address values become NULL here too, using the same IsNullOrEmpty rule.
        Params(6) = New SqlParameter("@strNewName", SqlDbType.NVarChar, 200)
        Params(6).Value = IIf(String.IsNullOrEmpty(_ChangeDriverOrCorrespondenceAddressRequestInfo.strNewName), DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.strNewName)
        Params(7) = New SqlParameter("@strNewAddress1", SqlDbType.NVarChar, 200)
        Params(7).Value = IIf(String.IsNullOrEmpty(_ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress1), DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress1)
        Params(8) = New SqlParameter("@strNewAddress2", SqlDbType.NVarChar, 200)
        Params(8).Value = IIf(String.IsNullOrEmpty(_ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress2), DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress2)
        Params(9) = New SqlParameter("@strNewAddress3", SqlDbType.NVarChar, 200)
        Params(9).Value = IIf(String.IsNullOrEmpty(_ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress3), DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress3)
        Params(10) = New SqlParameter("@strNewAddress4", SqlDbType.NVarChar, 200)
        Params(10).Value = IIf(String.IsNullOrEmpty(_ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress4), DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress4)
        Params(11) = New SqlParameter("@strNewAddress5", SqlDbType.NVarChar, 200)
        Params(11).Value = IIf(String.IsNullOrEmpty(_ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress5), DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.strNewAddress5)
        Params(12) = New SqlParameter("@strNewPostcode", SqlDbType.NVarChar, 200)
        Params(12).Value = IIf(String.IsNullOrEmpty(_ChangeDriverOrCorrespondenceAddressRequestInfo.strNewPostcode), DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.strNewPostcode)
        Params(13) = New SqlParameter("@strNewCountry", SqlDbType.NVarChar, 200)
        Params(13).Value = IIf(String.IsNullOrEmpty(_ChangeDriverOrCorrespondenceAddressRequestInfo.strNewCountry), DBNull.Value, _ChangeDriverOrCorrespondenceAddressRequestInfo.strNewCountry)

        Params(14) = New SqlParameter("@strOldDetails", SqlDbType.NVarChar, 1600)
        Params(14).Value = _ChangeDriverOrCorrespondenceAddressRequestInfo.strOldDetails

        ' The XML additional info is sent as NText, unchanged and without any NULL mapping, so its
        ' content and format are left to the procedure to interpret.
        Params(15) = New SqlParameter("@strXMLAdditionalInfo", SqlDbType.NText)
        Params(15).Value = _ChangeDriverOrCorrespondenceAddressRequestInfo.strXMLAdditionalInfo

        Try
            ' The scalar result becomes the success message, as in the owner method.
            Dim strErrorMessage As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ChangeDriverOrCorrespondenceAddress]", Params)
            _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorCode = "000"
            _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorMessage = strErrorMessage
        Catch ex As SqlException
            ' This Select has no "100" case. If the procedure raises "100", Case Else runs, so
            ' ErrorCode gets ex.Number and ErrorMessage gets the bare text "100".
            Select Case ex.Message
                Case "002"
                    _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorCode = "002"
                    _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "001"
                    _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorCode = "001"
                    _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                Case Else
                    _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorCode = ex.Number
                    _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorCode = "111"
            _ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorMessage = ex.Message
        Finally
            Erase Params
        End Try
    End Function

    ''' <summary>
    ''' Runs GTKT_SP_AppealNotContested with six values from _AppealNotContestedRequestInfo and
    ''' writes the outcome to _AppealNotContestedResponseInfo. Unlike the address methods, it sends
    ''' no name or address fields.
    ''' </summary>
    Public Sub AppealNotContested()
        ' Six parameters, indexes 0 to 5, all of them filled below.
        Dim Params(5) As SqlParameter
        Params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        Params(0).Value = _AppealNotContestedRequestInfo.intAttendantId
        Params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        Params(1).Value = _AppealNotContestedRequestInfo.intTicketID
        Params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        Params(2).Value = _AppealNotContestedRequestInfo.intStageID
        Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        Params(3).Value = _AppealNotContestedRequestInfo.dtEventDateTime
        Params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        Params(4).Value = _AppealNotContestedRequestInfo.strNotes
        Params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Convert.DBNull is the same DBNull value used in the address methods, so reason id 0
        ' again reaches the procedure as NULL.
        Params(5).Value = IIf(_AppealNotContestedRequestInfo.intReasonID = 0, Convert.DBNull, _AppealNotContestedRequestInfo.intReasonID)

        Try
            ' The procedure's first returned column is kept as the success message, and "000" is
            ' set whenever no error is raised.
            Dim strErrorMessage As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AppealNotContested]", Params)
            _AppealNotContestedResponseInfo.ErrorCode = "000"
            _AppealNotContestedResponseInfo.ErrorMessage = strErrorMessage
        Catch ex As SqlException
            ' Here "001" is the cancelled case and "002" the state-changed case, the reverse of
            ' the address methods, and "100" is handled.
            Select Case ex.Message
                Case "001"
                    _AppealNotContestedResponseInfo.ErrorCode = "001"
                    _AppealNotContestedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "100"
                    _AppealNotContestedResponseInfo.ErrorCode = "100"
                    _AppealNotContestedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _AppealNotContestedResponseInfo.ErrorCode = "002"
                    _AppealNotContestedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                Case Else
                    ' Unrecognised SQL errors keep the server's number and text, as in the address
                    ' methods.
                    _AppealNotContestedResponseInfo.ErrorCode = ex.Number
                    _AppealNotContestedResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            ' Any other exception is reported as "111".
            _AppealNotContestedResponseInfo.ErrorCode = "111"
            _AppealNotContestedResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Runs on every exit path, as in the methods above.
            Erase Params
        End Try
    End Sub

    ''' <summary>
    ''' Same six-parameter flow as AppealNotContested, calling GTKT_SP_AppealPostponementRequest,
    ''' reading _AppealPostponementRequestRequestInfo and writing
    ''' _AppealPostponementRequestResponseInfo.
    ''' </summary>
    Public Sub AppealPostponementRequest()
        Dim Params(5) As SqlParameter
        Params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        Params(0).Value = _AppealPostponementRequestRequestInfo.intAttendantId
        Params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        Params(1).Value = _AppealPostponementRequestRequestInfo.intTicketID
        Params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        Params(2).Value = _AppealPostponementRequestRequestInfo.intStageID
        Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        Params(3).Value = _AppealPostponementRequestRequestInfo.dtEventDateTime
        Params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        Params(4).Value = _AppealPostponementRequestRequestInfo.strNotes
        Params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Reason id 0 is sent as NULL; any other value is sent unchanged.
        Params(5).Value = IIf(_AppealPostponementRequestRequestInfo.intReasonID = 0, Convert.DBNull, _AppealPostponementRequestRequestInfo.intReasonID)

        Try
            ' A returned scalar becomes the success message under code "000".
            Dim strErrorMessage As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AppealPostponementRequest]", Params)
            _AppealPostponementRequestResponseInfo.ErrorCode = "000"
            _AppealPostponementRequestResponseInfo.ErrorMessage = strErrorMessage
        Catch ex As SqlException
            ' Codes follow the appeal pairing: "001" cancelled, "100" stage not allowed, "002"
            ' state changed by another user.
            Select Case ex.Message
                Case "001"
                    _AppealPostponementRequestResponseInfo.ErrorCode = "001"
                    _AppealPostponementRequestResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "100"
                    _AppealPostponementRequestResponseInfo.ErrorCode = "100"
                    _AppealPostponementRequestResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _AppealPostponementRequestResponseInfo.ErrorCode = "002"
                    _AppealPostponementRequestResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                Case Else
                    _AppealPostponementRequestResponseInfo.ErrorCode = ex.Number
                    _AppealPostponementRequestResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            ' Non-SQL failures are reported as "111" with the exception's text.
            _AppealPostponementRequestResponseInfo.ErrorCode = "111"
            _AppealPostponementRequestResponseInfo.ErrorMessage = ex.Message
        Finally
            Erase Params
        End Try
    End Sub

    ''' <summary>
    ''' Same six-parameter flow again, calling GTKT_SP_AppealContested with values from
    ''' _AppealContestedReqeustInfo and writing the outcome to _AppealContestedResponseInfo.
    ''' </summary>
    Public Sub AppealContested()
        Dim Params(5) As SqlParameter
        Params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        Params(0).Value = _AppealContestedReqeustInfo.intAttendantId
        Params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        Params(1).Value = _AppealContestedReqeustInfo.intTicketID
        Params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        Params(2).Value = _AppealContestedReqeustInfo.intStageID
        Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        Params(3).Value = _AppealContestedReqeustInfo.dtEventDateTime
        Params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        Params(4).Value = _AppealContestedReqeustInfo.strNotes
        Params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Reason id 0 becomes NULL, so the procedure can tell that no reason was chosen.
        Params(5).Value = IIf(_AppealContestedReqeustInfo.intReasonID = 0, Convert.DBNull, _AppealContestedReqeustInfo.intReasonID)

        Try
            ' On success the scalar result is the message and the code is "000".
            Dim strErrorMessage As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AppealContested]", Params)
            _AppealContestedResponseInfo.ErrorCode = "000"
            _AppealContestedResponseInfo.ErrorMessage = strErrorMessage
        Catch ex As SqlException
            ' Uses the same code pairing as the other appeal methods, so callers can read all
            ' three appeal responses the same way.
            Select Case ex.Message
                Case "001"
                    _AppealContestedResponseInfo.ErrorCode = "001"
                    _AppealContestedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "100"
                    _AppealContestedResponseInfo.ErrorCode = "100"
                    _AppealContestedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _AppealContestedResponseInfo.ErrorCode = "002"
                    _AppealContestedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                Case Else
                    ' Unmapped SQL errors keep the server's error number and message.
                    _AppealContestedResponseInfo.ErrorCode = ex.Number
                    _AppealContestedResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            _AppealContestedResponseInfo.ErrorCode = "111"
            _AppealContestedResponseInfo.ErrorMessage = ex.Message
        Finally
            ' The Finally block runs after both success and failure, as in every method here.
            Erase Params
        End Try
    End Sub

End Class
End Namespace
