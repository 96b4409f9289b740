' Sends permit letter, print, waiting-list issue and renewal actions to SQL Server stored
' procedures, and reports each outcome through a response object instead of a return value. Each
' public method reads its own request-info field and turns it into named SqlParameters. Where it
' does so, it maps empty strings, zero IDs and a 1980 date sentinel to database NULL. It then runs
' the procedure through DAL.SqlHelper.ExecuteScalar with BO_Common.strConnStr and writes an
' ErrorCode and ErrorMessage into the matching response-info field. The request field must
' therefore be filled before the call, and the response field read after it. "000" means success
' with the scalar result as the message, "111" means a non-SQL exception, and SQL errors are
' translated from short code strings carried in the exception message.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL


Namespace BO
    Partial Public Class BO_Permit
        Implements IDisposable

#Region "Private Variables"


#End Region

#Region "Public Methods"

        ''Permit Letter In
        Public Sub PermitLetterIn()
            ' Builds nine named parameters from _PermitletterInRequestInfo and runs
            ' GTKT_SP_PermitLetterIn, with the outcome written to _PermitletterInResponseInfo. Dim
            ' sqlParamArray(8) gives nine elements, slots 0 to 8, and every one is filled below.
            Dim sqlParamArray(8) As SqlParameter

            sqlParamArray(0) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
            sqlParamArray(0).Value = _PermitletterInRequestInfo.intPermitID

            sqlParamArray(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            sqlParamArray(1).Value = _PermitletterInRequestInfo.intAttendantId

            sqlParamArray(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            sqlParamArray(2).Value = _PermitletterInRequestInfo.dtEventDateTime

            sqlParamArray(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
            sqlParamArray(3).Value = _PermitletterInRequestInfo.intStageID

            sqlParamArray(4) = New SqlParameter("@ntxt_Notes", SqlDbType.NText)
            sqlParamArray(4).Value = _PermitletterInRequestInfo.ntxtNotes

            sqlParamArray(5) = New SqlParameter("@nv_OriginalFileName", SqlDbType.NVarChar, 500)
            ' An empty original file path is sent as database NULL instead of an empty string. A
            ' path of Nothing would throw on .Equals here, before the Try, so that failure reaches
            ' the caller rather than being reported as "111".
            sqlParamArray(5).Value = IIf(_PermitletterInRequestInfo.nvOriginalFilePath.Equals(String.Empty), Convert.DBNull, _PermitletterInRequestInfo.nvOriginalFilePath)

            sqlParamArray(6) = New SqlParameter("@bin_Document", SqlDbType.Image)
            ' The document arrives as Base64 text and is decoded to bytes for the Image column,
            ' while an empty string means no attachment and becomes NULL. A malformed Base64
            ' string raises a FormatException here, outside the Try, so it is not turned into code
            ' "111".
            If (_PermitletterInRequestInfo.nvDocument.Equals(String.Empty)) Then
                sqlParamArray(6).Value = Convert.DBNull
            Else
                sqlParamArray(6).Value = Convert.FromBase64String(_PermitletterInRequestInfo.nvDocument)
            End If

            sqlParamArray(7) = New SqlClient.SqlParameter("@int_ReasonID", SqlDbType.Int)
            ' Zero is treated as no reason and sent as NULL, so a reason ID of 0 is never passed
            ' as a real value; any other value, for example 7, is passed through as 7.
            sqlParamArray(7).Value = IIf(_PermitletterInRequestInfo.intReasonID = 0, Convert.DBNull, _PermitletterInRequestInfo.intReasonID)

            sqlParamArray(8) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
            ' Same zero-to-NULL rule for the assignee: 0 becomes NULL, while 12 is sent as 12.
            sqlParamArray(8).Value = IIf(_PermitletterInRequestInfo.intAssignedTo = 0, Convert.DBNull, _PermitletterInRequestInfo.intAssignedTo)

            Try
                ' The single scalar value the procedure returns is cast to String and becomes the
                ' success message.
                Dim strResults As String = CType(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitLetterIn]", sqlParamArray), String)

                ' "000" is set only if both ExecuteScalar and the cast complete without throwing.
                _PermitletterInResponseInfo.ErrorCode = "000"
                _PermitletterInResponseInfo.ErrorMessage = strResults

            Catch ex As SqlException
                ' The procedure signals known conflicts by raising an error whose whole message is
                ' a code string. The match is on the complete message text, so "001" followed by
                ' any extra wording falls through to Case Else.
                Select Case ex.Message
                    Case "001"
                        _PermitletterInResponseInfo.ErrorCode = "001"
                        ' "001" means the permit changed state under a concurrent user, and this
                        ' method gives the caller a full explanatory sentence for it.
                        _PermitletterInResponseInfo.ErrorMessage = "This Permit has been moved to another state by another user while you were setting up this action. This operation has been stopped. Please check the Permit history to determine what action has been taken."
                    Case Else
                        ' Unrecognised SQL errors keep the SQL Server error number as the code and
                        ' the raw server message as the text.
                        _PermitletterInResponseInfo.ErrorCode = ex.Number
                        _PermitletterInResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                ' Any non-SQL failure inside the Try, such as a failed cast of the scalar result,
                ' is reported as "111" with the exception's own message.
                _PermitletterInResponseInfo.ErrorCode = "111"
                _PermitletterInResponseInfo.ErrorMessage = ex.Message
            Finally
                ' Runs on success and on every caught path; it only drops the local reference to
                ' the array.
                sqlParamArray = Nothing
            End Try
        End Sub

        ''Get Permitletter
        Public Sub GetPrintPermitletter()
            ' Follows the same request and response pattern as PermitLetterIn, using
            ' _PrintPermitletterRequestInfo and GTKT_SP_PrintPermit. The permit ID is BigInt here
            ' as in PermitLetterIn, whereas the waiting-list and renewal methods declare it as
            ' Int.
            Dim sqlParamArray(8) As SqlParameter

            sqlParamArray(0) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
            sqlParamArray(0).Value = _PrintPermitletterRequestInfo.intPermitID

            sqlParamArray(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            sqlParamArray(1).Value = _PrintPermitletterRequestInfo.intAttendantId

            sqlParamArray(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            sqlParamArray(2).Value = _PrintPermitletterRequestInfo.dtEventDateTime

            sqlParamArray(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
            sqlParamArray(3).Value = _PrintPermitletterRequestInfo.intStageID

            sqlParamArray(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            ' Empty event notes become NULL. The operation, text date and locale below get no such
            ' mapping and are sent unchanged, empty strings included.
            sqlParamArray(4).Value = IIf(_PrintPermitletterRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _PrintPermitletterRequestInfo.ntxtEventNotes)

            sqlParamArray(5) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
            sqlParamArray(5).Value = _PrintPermitletterRequestInfo.nvOperation

            ' The event time is sent twice: as a DateTime in slot 2 and as a string of up to 50
            ' characters here. The string is passed exactly as the request holds it, with no
            ' formatting applied in this method.
            sqlParamArray(6) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
            sqlParamArray(6).Value = _PrintPermitletterRequestInfo.nvEventDateTime

            sqlParamArray(7) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            sqlParamArray(7).Value = _PrintPermitletterRequestInfo.nvLocaleID

            Try
                Dim strResults As String = CType(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PrintPermit]", sqlParamArray), String)

                _PrintPermitletterResponseInfo.ErrorCode = "000"
                _PrintPermitletterResponseInfo.ErrorMessage = strResults

            Catch ex As SqlException
                Select Case ex.Message
                    Case "001"
                        _PrintPermitletterResponseInfo.ErrorCode = "001"
                        ' For the "001" conflict this method returns the identifier
                        ' WSActionMovedToAnotherState rather than the full sentence PermitLetterIn
                        ' uses, so whatever displays the response must handle that identifier.
                        _PrintPermitletterResponseInfo.ErrorMessage = "WSActionMovedToAnotherState"
                    Case Else
                        _PrintPermitletterResponseInfo.ErrorCode = ex.Number
                        _PrintPermitletterResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                _PrintPermitletterResponseInfo.ErrorCode = "111"
                _PrintPermitletterResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParamArray = Nothing
            End Try
        End Sub

        ''issue Permit From WaitingList 
        Public Sub IssuePermitFromWaitingList()
            ' Issues a waiting-list permit through GTKT_SP_IssuePermitFromWaitingList with 34
            ' parameters, slots 0 to 33, all filled from _IssuePermitFromWaitingListRequestInfo.
            ' Optional text fields are tested with String.IsNullOrEmpty, so both Nothing and an
            ' empty string become SqlString.Null. Registration, colour, vehicle type and event
            ' notes are sent as given.
            Dim sqlParamArray(33) As SqlParameter

            sqlParamArray(0) = New SqlParameter("@intPermitID", SqlDbType.Int)
            sqlParamArray(0).Value = _IssuePermitFromWaitingListRequestInfo.intPermitID

            sqlParamArray(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParamArray(1).Value = _IssuePermitFromWaitingListRequestInfo.intAttendantID

            sqlParamArray(2) = New SqlParameter("@strPermitNumber", SqlDbType.NVarChar, 50)
            sqlParamArray(2).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strPermitNumber), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strPermitNumber)

            sqlParamArray(3) = New SqlParameter("@strReg", SqlDbType.NVarChar, 20)
            sqlParamArray(3).Value = _IssuePermitFromWaitingListRequestInfo.strReg

            sqlParamArray(4) = New SqlParameter("@intPermitTypeId", SqlDbType.Int)
            sqlParamArray(4).Value = _IssuePermitFromWaitingListRequestInfo.intPermitTypeId

            sqlParamArray(5) = New SqlParameter("@intPermitZoneId", SqlDbType.Int)
            sqlParamArray(5).Value = _IssuePermitFromWaitingListRequestInfo.intPermitZoneId

            sqlParamArray(6) = New SqlParameter("@strMake", SqlDbType.NVarChar, 50)
            sqlParamArray(6).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strMake), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strMake)

            sqlParamArray(7) = New SqlParameter("@strModel", SqlDbType.NVarChar, 50)
            sqlParamArray(7).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strModel), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strModel)

            sqlParamArray(8) = New SqlParameter("@strColor", SqlDbType.NVarChar, 50)
            sqlParamArray(8).Value = _IssuePermitFromWaitingListRequestInfo.strColour

            sqlParamArray(9) = New SqlParameter("@strVehicleType", SqlDbType.NVarChar, 50)
            sqlParamArray(9).Value = _IssuePermitFromWaitingListRequestInfo.strVehicleType

            sqlParamArray(10) = New SqlParameter("@dtIssueDate", SqlDbType.DateTime)
            sqlParamArray(10).Value = _IssuePermitFromWaitingListRequestInfo.dtIssueDate

            sqlParamArray(11) = New SqlParameter("@dtValidUntil", SqlDbType.DateTime)
            sqlParamArray(11).Value = _IssuePermitFromWaitingListRequestInfo.dtValidUntil

            sqlParamArray(12) = New SqlParameter("@dtTaxExpiry", SqlDbType.DateTime)
            ' Midnight on 1 January 1980 stands for no tax expiry and becomes NULL. Equals
            ' compares the full DateTime, so #1/1/1980# is nulled while #1/1/1980 08:00# is sent
            ' as a real date.
            sqlParamArray(12).Value = IIf(_IssuePermitFromWaitingListRequestInfo.dtTaxExpiry.Equals(New DateTime(1980, 1, 1)), SqlTypes.SqlDateTime.Null, _IssuePermitFromWaitingListRequestInfo.dtTaxExpiry)

            sqlParamArray(13) = New SqlParameter("@dtDOA", SqlDbType.DateTime)
            sqlParamArray(13).Value = _IssuePermitFromWaitingListRequestInfo.dtDOA

            sqlParamArray(14) = New SqlParameter("@dtDateandTimeIssued", SqlDbType.DateTime)
            sqlParamArray(14).Value = _IssuePermitFromWaitingListRequestInfo.dtDateandTimeIssued

            sqlParamArray(15) = New SqlParameter("@strContactName", SqlDbType.NVarChar, 100)
            sqlParamArray(15).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactName), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactName)

            sqlParamArray(16) = New SqlParameter("@strContactAddr1", SqlDbType.NVarChar, 100)
            sqlParamArray(16).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactAddr1), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactAddr1)

            sqlParamArray(17) = New SqlParameter("@strContactAddr2", SqlDbType.NVarChar, 100)
            sqlParamArray(17).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactAddr2), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactAddr2)

            sqlParamArray(18) = New SqlParameter("@strContactAddr3", SqlDbType.NVarChar, 100)
            sqlParamArray(18).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactAddr3), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactAddr3)

            sqlParamArray(19) = New SqlParameter("@strContactAddr4", SqlDbType.NVarChar, 100)
            sqlParamArray(19).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactAddr4), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactAddr4)

            sqlParamArray(20) = New SqlParameter("@strContactAddr5", SqlDbType.NVarChar, 100)
            sqlParamArray(20).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactAddr5), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactAddr5)

            sqlParamArray(21) = New SqlParameter("@strContactPostCode", SqlDbType.NVarChar, 100)
            sqlParamArray(21).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactPostCode), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactPostCode)

            sqlParamArray(22) = New SqlParameter("@strContactCountry", SqlDbType.NVarChar, 100)
            sqlParamArray(22).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactCountry), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactCountry)

            sqlParamArray(23) = New SqlParameter("@strContactPhone", SqlDbType.NVarChar, 100)
            sqlParamArray(23).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strContactPhone), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strContactPhone)

            sqlParamArray(24) = New SqlParameter("@strTaxNumber", SqlDbType.NVarChar, 20)
            sqlParamArray(24).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strTaxNumber), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strTaxNumber)

            sqlParamArray(25) = New SqlParameter("@strReceiptNumber", SqlDbType.NVarChar, 20)
            sqlParamArray(25).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strReceiptNumber), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strReceiptNumber)

            sqlParamArray(26) = New SqlParameter("@strNotes", SqlDbType.NText)
            sqlParamArray(26).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strNotes), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strNotes)

            sqlParamArray(27) = New SqlParameter("@nvDocumentList", SqlDbType.NVarChar, 1000)
            ' The document list travels as one text value of up to 1000 characters, and an empty
            ' list becomes NULL.
            sqlParamArray(27).Value = IIf(String.IsNullOrEmpty(_IssuePermitFromWaitingListRequestInfo.strDocumentList), SqlTypes.SqlString.Null, _IssuePermitFromWaitingListRequestInfo.strDocumentList)

            sqlParamArray(28) = New SqlParameter("@bitOverrideAddressQuota", SqlDbType.Bit)
            ' The quota override flag and the address match count are passed through unchanged;
            ' this method does not check them against each other.
            sqlParamArray(28).Value = _IssuePermitFromWaitingListRequestInfo.bitOverrideAddressQuota

            sqlParamArray(29) = New SqlParameter("@intAddressMatchCount", SqlDbType.Int)
            sqlParamArray(29).Value = _IssuePermitFromWaitingListRequestInfo.intAddressMatchCount

            sqlParamArray(30) = New SqlParameter("@strEventNotes", SqlDbType.NVarChar, 2000)
            sqlParamArray(30).Value = _IssuePermitFromWaitingListRequestInfo.strEventNotes

            sqlParamArray(31) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
            sqlParamArray(31).Value = _IssuePermitFromWaitingListRequestInfo.intUserAssignedTo

            sqlParamArray(32) = New SqlParameter("@intStageID", SqlDbType.Int)
            sqlParamArray(32).Value = _IssuePermitFromWaitingListRequestInfo.intStageId

            sqlParamArray(33) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' A reason ID of 0 means none and is sent as DBNull.Value, the same effect as the IIf
            ' form in PermitLetterIn.
            If _IssuePermitFromWaitingListRequestInfo.intReasonID = 0 Then
                sqlParamArray(33).Value = DBNull.Value
            Else
                sqlParamArray(33).Value = _IssuePermitFromWaitingListRequestInfo.intReasonID
            End If

            Try
                Dim strResults As String = CType(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_IssuePermitFromWaitingList]", sqlParamArray), String)

                _IssuePermitFromWaitingListResponseInfo.ErrorCode = "000"
                _IssuePermitFromWaitingListResponseInfo.ErrorMessage = strResults

            Catch ex As SqlException
                ' This procedure has three known codes. "001" and "002" carry almost the same
                ' wording, differing only in the spacing after "action.", so the code rather than
                ' the text tells them apart. "003" means another user moved the permit into a
                ' state that forbids this action.
                Select Case ex.Message
                    Case "001"
                        _IssuePermitFromWaitingListResponseInfo.ErrorCode = "001"
                        _IssuePermitFromWaitingListResponseInfo.ErrorMessage = "This permit has been issued by another user, while you were setting up the action.This operation has been stopped. Please check the permit history to determine what action has been taken"
                    Case "002"
                        _IssuePermitFromWaitingListResponseInfo.ErrorCode = "002"
                        _IssuePermitFromWaitingListResponseInfo.ErrorMessage = "This permit has been issued by another user, while you were setting up the action. This operation has been stopped. Please check the permit history to determine what action has been taken."
                    Case "003"
                        _IssuePermitFromWaitingListResponseInfo.ErrorCode = "003"
                        _IssuePermitFromWaitingListResponseInfo.ErrorMessage = "This action is not now permitted on this permit as another user has moved it into a state where this action is not permitted."
                    Case Else
                        _IssuePermitFromWaitingListResponseInfo.ErrorCode = ex.Number
                        _IssuePermitFromWaitingListResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                _IssuePermitFromWaitingListResponseInfo.ErrorCode = "111"
                _IssuePermitFromWaitingListResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParamArray = Nothing
            End Try
        End Sub

        ''renew Permit 
        Public Sub RenewPermit()
            ' Renews a permit through GTKT_SP_PermitRenew, reading _RenewPermitRequestInfo and
            ' writing the result to _RenewPermitResponseInfo.
            Dim sqlParamArray(16) As SqlParameter

            ' Slot 1 is set before slot 0. Assignment order does not matter, because a stored
            ' procedure call binds these parameters by their names.
            sqlParamArray(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParamArray(1).Value = _RenewPermitRequestInfo.intAttendantID

            sqlParamArray(0) = New SqlParameter("@intPermitID", SqlDbType.Int)
            sqlParamArray(0).Value = _RenewPermitRequestInfo.intPermitID

            sqlParamArray(2) = New SqlParameter("@dtIssueDate", SqlDbType.DateTime)
            sqlParamArray(2).Value = _RenewPermitRequestInfo.dtIssueDate

            sqlParamArray(3) = New SqlParameter("@dtValidUntil", SqlDbType.DateTime)
            sqlParamArray(3).Value = _RenewPermitRequestInfo.dtValidUntil

            sqlParamArray(4) = New SqlParameter("@dtDOA", SqlDbType.DateTime)
            sqlParamArray(4).Value = _RenewPermitRequestInfo.dtDOA

            sqlParamArray(5) = New SqlParameter("@strNotes", SqlDbType.NText)
            ' Both notes fields become NULL when they are Nothing or empty.
            sqlParamArray(5).Value = IIf(String.IsNullOrEmpty(_RenewPermitRequestInfo.strNotes), SqlTypes.SqlString.Null, _RenewPermitRequestInfo.strNotes)

            sqlParamArray(6) = New SqlParameter("@strEventNotes", SqlDbType.NVarChar, 2000)
            sqlParamArray(6).Value = IIf(String.IsNullOrEmpty(_RenewPermitRequestInfo.strEventNotes), SqlTypes.SqlString.Null, _RenewPermitRequestInfo.strEventNotes)

            sqlParamArray(7) = New SqlParameter("@intNewStageID", SqlDbType.Int)
            sqlParamArray(7).Value = _RenewPermitRequestInfo.intNewStageId

            sqlParamArray(8) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' Unlike PermitLetterIn and IssuePermitFromWaitingList, a reason ID of 0 is sent here
            ' as 0, not as NULL.
            sqlParamArray(8).Value = _RenewPermitRequestInfo.intReasonID

            sqlParamArray(9) = New SqlParameter("@boolIsSaveStage", SqlDbType.Bit)
            ' The save-stage flag, status, description column, event description and type IDs,
            ' locale and operation ID are all passed through with no defaults or null mapping.
            sqlParamArray(9).Value = _RenewPermitRequestInfo.boolIsSaveStage

            sqlParamArray(10) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 10)
            sqlParamArray(10).Value = _RenewPermitRequestInfo.pstrStatus

            sqlParamArray(11) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 50)
            sqlParamArray(11).Value = _RenewPermitRequestInfo.pstrDescCol

            sqlParamArray(12) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
            sqlParamArray(12).Value = _RenewPermitRequestInfo.pintEventDescID

            sqlParamArray(13) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
            sqlParamArray(13).Value = _RenewPermitRequestInfo.pintEventTypeID

            sqlParamArray(14) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            sqlParamArray(14).Value = _RenewPermitRequestInfo.nvLocaleID

            sqlParamArray(15) = New SqlParameter("@intOperationID", SqlDbType.Int)
            sqlParamArray(15).Value = _RenewPermitRequestInfo.intOperationID

            Try
                Dim strResults As String = CType(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitRenew]", sqlParamArray), String)

                _RenewPermitResponseInfo.ErrorCode = "000"
                _RenewPermitResponseInfo.ErrorMessage = strResults

            Catch ex As SqlException
                ' The known codes map to identifiers: "001" to WSRenewPermit1 and "100" to
                ' WSRenewPermit2. Any other SQL error keeps its number and server text, as in the
                ' other methods.
                Select Case ex.Message
                    Case "001"
                        _RenewPermitResponseInfo.ErrorCode = "001"
                        _RenewPermitResponseInfo.ErrorMessage = "WSRenewPermit1"
                    Case "100"
                        _RenewPermitResponseInfo.ErrorCode = "100"
                        _RenewPermitResponseInfo.ErrorMessage = "WSRenewPermit2"
                    Case Else
                        _RenewPermitResponseInfo.ErrorCode = ex.Number
                        _RenewPermitResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                ' "111" again marks a non-SQL exception raised inside the Try, carrying that
                ' exception's message.
                _RenewPermitResponseInfo.ErrorCode = "111"
                _RenewPermitResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParamArray = Nothing
            End Try
        End Sub

#End Region

    End Class
End Namespace
