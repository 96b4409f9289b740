Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Linq.Expressions
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Permit
    Implements IDisposable

#Region "Variables"


#End Region
    ''' <summary>
    ''' Takes its values as arguments rather than from a request field. Any exception from the
    ''' procedure is caught and discarded, so the caller gets no indication of whether the event was
    ''' written.
    ''' </summary>
    Public Overloads Sub GenerateEventForAutoPermitNumber(ByVal intOrganisationId As Integer, ByVal intAttendantId As Integer, ByVal strGeneratedNumber As String)
        ' In VB the bound is the highest index, so sp(2) gives three slots, one for each parameter
        ' below.
        Dim sp(2) As SqlParameter
        sp(0) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
        sp(0).Value = intOrganisationId
        sp(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sp(1).Value = intAttendantId
        sp(2) = New SqlParameter("@strPermitNumber", SqlDbType.NVarChar, 50)
        sp(2).Value = strGeneratedNumber
        Try
            ' Runs as a non-query, so nothing is read back from the procedure.
            SqlHelper.ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitAutoGenerateEvent]", sp)
        Catch ex As Exception
        Finally
            ' Runs on both success and failure; it only clears this method's local reference to
            ' the array.
            sp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the procedure completes. Neither Catch block has a Return, so on any
    ''' error the function ends with the Boolean default False. The details are in
    ''' _revokeResponseInfo either way.
    ''' </summary>
    Public Overloads Function RevokePermit() As Boolean
        Dim sp(13) As SqlParameter
        sp(0) = New SqlParameter("@PermitID", SqlDbType.Int)
        sp(0).Value = _revokeRequestInfo.intPermitID
        sp(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sp(1).Value = _revokeRequestInfo.intAttendantID
        sp(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        sp(2).Value = _revokeRequestInfo.strAddNote
        sp(3) = New SqlParameter("@intrevokeReasonId", SqlDbType.Int)
        ' A reason of 0 means no reason was chosen and is sent as NULL. IIf yields Object, so
        ' either branch fits the parameter's Value.
        sp(3).Value = IIf(_revokeRequestInfo.intrevokeReason = 0, DBNull.Value, _revokeRequestInfo.intrevokeReason)
        sp(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        ' The event time comes from the caller and is not taken from the clock here.
        sp(4).Value = _revokeRequestInfo.dtEventDateTime
        sp(5) = New SqlParameter("@intStageId", SqlDbType.Int)
        sp(5).Value = _revokeRequestInfo.intStageID
        sp(6) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 10)
        sp(6).Value = _revokeRequestInfo.nvStatus
        sp(7) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 100)
        sp(7).Value = _revokeRequestInfo.nvDesc
        sp(8) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        sp(8).Value = _revokeRequestInfo.intEventTypeID
        sp(9) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        sp(9).Value = _revokeRequestInfo.intEventDescID
        sp(10) = New SqlParameter("@intNewStageID", SqlDbType.Int)
        sp(10).Value = _revokeRequestInfo.intNewStageID
        sp(11) = New SqlParameter("@boolIsSaveStage", SqlDbType.Bit)
        ' Both stage values are passed through unchanged. Whether the stage is saved is decided
        ' inside the procedure using this flag.
        sp(11).Value = _revokeRequestInfo.boolIsSaveStage
        sp(12) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        sp(12).Value = _revokeRequestInfo.nvLocaleID

        Try
            ' ExecuteScalar returns the first column of the first row. On success that text, not
            ' an error message, is stored in ErrorMessage so the caller can use it.
            Dim strDetails As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RevokePermit]", sp)
            _revokeResponseInfo.ErrorCode = "000"
            _revokeResponseInfo.ErrorMessage = strDetails
            Return True
        Catch ex As SqlException
            Dim getError As String = ex.Message
            ' The procedure signals business conditions by raising an error whose message text is
            ' exactly "001" or "002". Matching is on the full message, so any extra text makes it
            ' fall to the generic branch.
            If getError = "001" Then
                _revokeResponseInfo.ErrorCode = "001"
                ' Each of the two known codes is given a fixed message string in place of the raw
                ' SQL text.
                _revokeResponseInfo.ErrorMessage = "WSPermitCancelledByAnotherUser"

            ElseIf getError = "002" Then
                _revokeResponseInfo.ErrorCode = "002"
                _revokeResponseInfo.ErrorMessage = "WSActionNotPermitted"
            Else
                ' Any other SQL error passes through its server error number (for example, a
                ' deadlock victim would give 1205) and its original message.
                _revokeResponseInfo.ErrorCode = ex.Number
                _revokeResponseInfo.ErrorMessage = ex.Message
            End If

        Catch ex As Exception
            ' "111" marks failures that are not SqlExceptions, such as a connection string or
            ' conversion problem.
            _revokeResponseInfo.ErrorCode = "111"
            _revokeResponseInfo.ErrorMessage = ex.Message

        Finally
            sp = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves every editable field of an existing permit in a single procedure call. It returns
    ''' nothing, and the outcome is left only in _EditViewPermitResponseInfo.
    ''' </summary>
    Public Overloads Sub EditViewPermit()
        ' Upper bound 32 gives 33 slots, and each one is filled before the call.
        Dim sp(32) As SqlParameter

        sp(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sp(0).Value = _EditViewPermitRequestInfo.intAttendantID

        sp(1) = New SqlParameter("@strEventNotes", SqlDbType.NVarChar, 1000)
        sp(1).Value = _EditViewPermitRequestInfo.strEventNotes

        sp(2) = New SqlParameter("@strPermitNumber", SqlDbType.NVarChar, 50)
        ' Strings that are Nothing or empty become SQL NULL through SqlString.Null, so the column
        ' is cleared rather than set to an empty string. Registration, colour, vehicle type and
        ' event notes skip this test and are passed as they stand.
        sp(2).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strPermitNumber), SqlString.Null, _EditViewPermitRequestInfo.strPermitNumber)

        sp(3) = New SqlParameter("@strReg", SqlDbType.NVarChar, 20)
        sp(3).Value = _EditViewPermitRequestInfo.strReg

        sp(4) = New SqlParameter("@nvDocumentList", SqlDbType.NVarChar, 1000)
        sp(4).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strDocumentList), SqlString.Null, _EditViewPermitRequestInfo.strDocumentList)

        sp(5) = New SqlParameter("@intPermitTypeId", SqlDbType.Int)
        ' Type, zone and the dates that follow are sent without any NULL mapping, so the caller
        ' must supply real values.
        sp(5).Value = _EditViewPermitRequestInfo.intPermitTypeId

        sp(6) = New SqlParameter("@intPermitZoneId", SqlDbType.Int)
        sp(6).Value = _EditViewPermitRequestInfo.intPermitZoneId

        sp(7) = New SqlParameter("@strMake", SqlDbType.NVarChar, 50)
        sp(7).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strMake), SqlString.Null, _EditViewPermitRequestInfo.strMake)

        sp(8) = New SqlParameter("@strModel", SqlDbType.NVarChar, 50)
        sp(8).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strModel), SqlString.Null, _EditViewPermitRequestInfo.strModel)

        sp(9) = New SqlParameter("@strColor", SqlDbType.NVarChar, 50)
        sp(9).Value = _EditViewPermitRequestInfo.strColour

        sp(10) = New SqlParameter("@strVehicleType", SqlDbType.NVarChar, 50)
        sp(10).Value = _EditViewPermitRequestInfo.strVehicleType

        sp(11) = New SqlParameter("@dtIssueDate", SqlDbType.DateTime)
        sp(11).Value = _EditViewPermitRequestInfo.dtIssueDate

        sp(12) = New SqlParameter("@dtValidUntil", SqlDbType.DateTime)
        sp(12).Value = _EditViewPermitRequestInfo.dtValidUntil

        sp(13) = New SqlParameter("@dtTaxExpiry", SqlDbType.DateTime)
        ' 1 January 1980 stands for "no tax expiry" and is sent as NULL. Equals compares exact
        ' ticks, so 1980-01-01 00:00 becomes NULL, but 1980-01-01 09:30 is stored as a real date.
        sp(13).Value = IIf(_EditViewPermitRequestInfo.dtTaxExpiry.Equals(New DateTime(1980, 1, 1)), SqlDateTime.Null, _EditViewPermitRequestInfo.dtTaxExpiry)

        sp(14) = New SqlParameter("@dtDOA", SqlDbType.DateTime)
        sp(14).Value = _EditViewPermitRequestInfo.dtDOA

        sp(15) = New SqlParameter("@dtDateandTimeIssued", SqlDbType.DateTime)
        sp(15).Value = _EditViewPermitRequestInfo.dtDateandTimeIssued

        sp(16) = New SqlParameter("@strContactName", SqlDbType.NVarChar, 100)
        sp(16).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactName), SqlString.Null, _EditViewPermitRequestInfo.strContactName)

        sp(17) = New SqlParameter("@strContactAddr1", SqlDbType.NVarChar, 100)
        sp(17).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactAddr1), SqlString.Null, _EditViewPermitRequestInfo.strContactAddr1)

        sp(18) = New SqlParameter("@strContactAddr2", SqlDbType.NVarChar, 100)
        sp(18).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactAddr2), SqlString.Null, _EditViewPermitRequestInfo.strContactAddr2)

        sp(19) = New SqlParameter("@strContactAddr3", SqlDbType.NVarChar, 100)
        sp(19).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactAddr3), SqlString.Null, _EditViewPermitRequestInfo.strContactAddr3)

        sp(20) = New SqlParameter("@strContactAddr4", SqlDbType.NVarChar, 100)
        sp(20).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactAddr4), SqlString.Null, _EditViewPermitRequestInfo.strContactAddr4)

        sp(21) = New SqlParameter("@strContactAddr5", SqlDbType.NVarChar, 100)
        sp(21).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactAddr5), SqlString.Null, _EditViewPermitRequestInfo.strContactAddr5)

        sp(22) = New SqlParameter("@strContactPostCode", SqlDbType.NVarChar, 100)
        sp(22).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactPostCode), SqlString.Null, _EditViewPermitRequestInfo.strContactPostCode)

        sp(23) = New SqlParameter("@strContactCountry", SqlDbType.NVarChar, 100)
        sp(23).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactCountry), SqlString.Null, _EditViewPermitRequestInfo.strContactCountry)

        sp(24) = New SqlParameter("@strContactPhone", SqlDbType.NVarChar, 100)
        sp(24).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strContactPhone), SqlString.Null, _EditViewPermitRequestInfo.strContactPhone)

        sp(25) = New SqlParameter("@strTaxNumber", SqlDbType.NVarChar, 20)
        sp(25).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strTaxNumber), SqlString.Null, _EditViewPermitRequestInfo.strTaxNumber)

        sp(26) = New SqlParameter("@strReceiptNumber", SqlDbType.NVarChar, 20)
        sp(26).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strReceiptNumber), SqlString.Null, _EditViewPermitRequestInfo.strReceiptNumber)

        sp(27) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' NText has no length limit, unlike the 1000-character event notes in sp(1). Empty notes
        ' are sent as NULL.
        sp(27).Value = IIf(String.IsNullOrEmpty(_EditViewPermitRequestInfo.strNotes), SqlString.Null, _EditViewPermitRequestInfo.strNotes)

        sp(28) = New SqlParameter("@intPermitID", SqlDbType.Int)
        ' The permit being edited is identified here, near the end of the array. SqlParameter
        ' matches by name, so the position in the array does not matter to the procedure.
        sp(28).Value = _EditViewPermitRequestInfo.intPermitID

        sp(29) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        sp(29).Value = _EditViewPermitRequestInfo.intUserAssignedTo

        sp(30) = New SqlParameter("@bitOverrideAddressQuota", SqlDbType.Bit)
        ' The quota override flag and the address match count are passed unchanged, and the
        ' procedure decides how to apply them.
        sp(30).Value = _EditViewPermitRequestInfo.bitOverrideAddressQuota

        sp(31) = New SqlParameter("@intAddressMatchCount", SqlDbType.Int)
        sp(31).Value = _EditViewPermitRequestInfo.intAddressMatchCount
        sp(32) = New SqlParameter("@intNewStageID", SqlDbType.Int)
        sp(32).Value = _EditViewPermitRequestInfo.intNewStageId
        Try
            ' The scalar is converted to Integer. A result that cannot convert raises an exception
            ' that is handled by the general Catch as "111". On success the message is fixed text,
            ' not the procedure's output.
            Dim intPermitID As Integer = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitEdit]", sp)
            _EditViewPermitResponseInfo.ErrorCode = "000"
            _EditViewPermitResponseInfo.ErrorMessage = "Permit Updated Successfully."
        Catch ex As SqlException
            Dim getError As String = ex.Message
            ' Only "001" is recognised here, and by its message it means the permit number already
            ' exists. Unlike RevokePermit, "002" falls through to the generic branch with its raw
            ' text.
            If getError = "001" Then
                _EditViewPermitResponseInfo.ErrorCode = "001"
                _EditViewPermitResponseInfo.ErrorMessage = "This Permit Number has added by another user, either while you were setting up the action, or has been added previously. This operation has been stopped. Please refresh the page and start entry again, to add permit successfully. If the operation fails again with this message, please contact your System Administrator, quoting this error."
            Else
                _EditViewPermitResponseInfo.ErrorCode = ex.Number
                _EditViewPermitResponseInfo.ErrorMessage = ex.Message
            End If

        Catch ex As Exception
            ' Same "111" convention as RevokePermit, so callers can handle both responses the same
            ' way.
            _EditViewPermitResponseInfo.ErrorCode = "111"
            _EditViewPermitResponseInfo.ErrorMessage = ex.Message

        Finally
            sp = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Records an outgoing letter for a permit. This covers the event details, the text to merge
    ''' into the letter, the correspondence address and the signatory. The result is written to
    ''' _PermitletterOutResponseInfo.
    ''' </summary>
    Public Overloads Sub GetPermitletterOut()
        Dim sp(19) As SqlParameter
        ' The permit ID is sent as BigInt here, while the other methods declare it as Int.
        sp(0) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
        sp(0).Value = _PermitletterOutRequestInfo.intPermitID
        sp(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        sp(1).Value = _PermitletterOutRequestInfo.intAttendantId
        sp(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
        sp(2).Value = _PermitletterOutRequestInfo.dtEventDateTime
        sp(3) = New SqlParameter("@int_StageID", SqlDbType.Int)
        sp(3).Value = _PermitletterOutRequestInfo.intStageID
        sp(4) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
        ' Emptiness is tested by calling Equals on the field itself, so every string field used
        ' this way must be set, at least to an empty string, before the call. This code runs
        ' before the Try, so an exception here reaches the caller instead of the response object.
        ' Empty strings become NULL through Convert.DBNull.
        sp(4).Value = IIf(_PermitletterOutRequestInfo.ntxtEventNotes.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.ntxtEventNotes)
        sp(5) = New SqlParameter("@ntxt_PermitCorrespodenceTextForMerge", SqlDbType.NText)
        sp(5).Value = IIf(_PermitletterOutRequestInfo.ntxtPermitCorrespodenceTextForMerge.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.ntxtPermitCorrespodenceTextForMerge)
        sp(6) = New SqlParameter("@nv_CorrespondenceName", SqlDbType.NVarChar, 100)
        sp(6).Value = IIf(_PermitletterOutRequestInfo.nvCorrespondenceName.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvCorrespondenceName)
        sp(7) = New SqlParameter("@nv_CorrespondenceAddr1", SqlDbType.NVarChar, 100)
        sp(7).Value = IIf(_PermitletterOutRequestInfo.nvCorrespondenceAddr1.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvCorrespondenceAddr1)
        sp(8) = New SqlParameter("@nv_CorrespondenceAddr2", SqlDbType.NVarChar, 100)
        sp(8).Value = IIf(_PermitletterOutRequestInfo.nvCorrespondenceAddr2.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvCorrespondenceAddr2)
        sp(9) = New SqlParameter("@nv_CorrespondenceAddr3", SqlDbType.NVarChar, 100)
        sp(9).Value = IIf(_PermitletterOutRequestInfo.nvCorrespondenceAddr3.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvCorrespondenceAddr3)
        sp(10) = New SqlParameter("@nv_CorrespondenceAddr4", SqlDbType.NVarChar, 100)
        sp(10).Value = IIf(_PermitletterOutRequestInfo.nvCorrespondenceAddr4.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvCorrespondenceAddr4)
        sp(11) = New SqlParameter("@nv_CorrespondenceAddr5", SqlDbType.NVarChar, 100)
        sp(11).Value = IIf(_PermitletterOutRequestInfo.nvCorrespondenceAddr5.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvCorrespondenceAddr5)
        sp(12) = New SqlParameter("@nv_CorrespondencePostCode", SqlDbType.NVarChar, 100)
        sp(12).Value = IIf(_PermitletterOutRequestInfo.nvCorrespondencePostCode.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvCorrespondencePostCode)
        sp(13) = New SqlParameter("@nv_SignatoryName", SqlDbType.NVarChar, 100)
        sp(13).Value = IIf(_PermitletterOutRequestInfo.nvSignatoryName.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvSignatoryName)
        sp(14) = New SqlParameter("@nv_SignatoryTitle", SqlDbType.NVarChar, 100)
        sp(14).Value = IIf(_PermitletterOutRequestInfo.nvSignatoryTitle.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvSignatoryTitle)
        sp(15) = New SqlParameter("@nv_SignatoryPhoneNumber", SqlDbType.NVarChar, 100)
        sp(15).Value = IIf(_PermitletterOutRequestInfo.nvSignatoryPhoneNumber.Equals(String.Empty), Convert.DBNull, _PermitletterOutRequestInfo.nvSignatoryPhoneNumber)
        sp(16) = New SqlParameter("@int_ReasonID", SqlDbType.Int)
        ' Reason 0 means none chosen and is sent as NULL. Assigned-to on the next parameter
        ' follows the same rule.
        sp(16).Value = IIf(_PermitletterOutRequestInfo.intReasonID = 0, Convert.DBNull, _PermitletterOutRequestInfo.intReasonID)
        sp(17) = New SqlParameter("@int_AssignedTo", SqlDbType.Int)
        sp(17).Value = IIf(_PermitletterOutRequestInfo.intAssignedTo = 0, Convert.DBNull, _PermitletterOutRequestInfo.intAssignedTo)
        sp(18) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 50)
        ' The operation name is passed through unchanged, so one procedure can serve more than one
        ' kind of letter action.
        sp(18).Value = _PermitletterOutRequestInfo.nvOperation
        sp(19) = New SqlParameter("@nv_EventDateTime", SqlDbType.NVarChar, 50)
        ' The event time is sent a second time as text, next to the typed value in sp(2). The
        ' caller fills both.
        sp(19).Value = _PermitletterOutRequestInfo.nvEventDateTime
        Try
            ' As in RevokePermit, the procedure's scalar result becomes ErrorMessage on success.
            Dim strRetValue As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitLetterOut]", sp)
            _PermitletterOutResponseInfo.ErrorCode = "000"
            _PermitletterOutResponseInfo.ErrorMessage = strRetValue
        Catch ex As SqlException
            Dim getError As String = ex.Message
            ' "001" means another user has moved the permit into a state where this action is no
            ' longer allowed.
            If getError = "001" Then
                _PermitletterOutResponseInfo.ErrorCode = "001"
                _PermitletterOutResponseInfo.ErrorMessage = "This action is not now permitted on this permit as another user has moved it into a state where this action is not permitted."
            Else
                ' Other SQL errors keep their server number and message.
                _PermitletterOutResponseInfo.ErrorCode = ex.Number
                _PermitletterOutResponseInfo.ErrorMessage = ex.Message
            End If

        Catch ex As Exception
            _PermitletterOutResponseInfo.ErrorCode = "111"
            ' Non-SQL failures inside the Try are reported as "111" with the exception text.
            _PermitletterOutResponseInfo.ErrorMessage = ex.Message

        Finally
            sp = Nothing
        End Try
    End Sub

End Class
End Namespace
