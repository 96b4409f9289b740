' Adds four ticket operations. Each one reads a request-info object held on the instance and
' builds a SqlParameter array from it. It then runs one stored procedure through the SqlHelper
' ExecuteScalar or ExecuteNonQuery helpers and writes an ErrorCode and ErrorMessage into the
' matching response-info object. Callers must fill the request object before the call and read the
' response object afterwards, because failures inside the Try come back as codes rather than
' exceptions. "000" means success, and "111" means a non-SQL exception. The procedures report
' known business failures by raising an error whose whole message text is a short code, which each
' method maps to its own message.
Imports System.Data.SqlClient
Imports torriZa.DAL.SqlHelper

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

    ''' <summary>
    ''' Builds six parameters from _MarkStatDecOOTRejectedRequestInfo and runs the rejection
    ''' procedure. The procedure's scalar result is returned to the caller in the response's
    ''' ErrorMessage, not in a separate field.
    ''' </summary>
    Public Sub MarkStatDecOOTRejected()

        ' The array bound is the last index, not the count, so (5) gives six slots, 0 to 5. Each
        ' slot must be filled before the array is passed on.
        Dim sqlParams() As SqlParameter = New SqlParameter(5) {}

        sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParams(0).Value = _MarkStatDecOOTRejectedRequestInfo.intAttendantId

        sqlParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParams(1).Value = _MarkStatDecOOTRejectedRequestInfo.intTicketID

        sqlParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParams(2).Value = _MarkStatDecOOTRejectedRequestInfo.intStageID

        sqlParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParams(3).Value = _MarkStatDecOOTRejectedRequestInfo.dtEventDateTime

        sqlParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParams(4).Value = _MarkStatDecOOTRejectedRequestInfo.strNotes

        sqlParams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 means no reason and is sent as SQL NULL. For example, 0 sends NULL and
        ' 7 sends 7. IIf evaluates both branches, which is harmless here because neither branch
        ' can fail.
        sqlParams(5).Value = IIf(_MarkStatDecOOTRejectedRequestInfo.intReasonID = 0, Convert.DBNull, _MarkStatDecOOTRejectedRequestInfo.intReasonID)

        Try
            Dim id As String = ""
            ' The first column of the first row returned by the procedure is cast to String. On
            ' success it becomes the ErrorMessage, so callers read the returned value there when
            ' ErrorCode is "000".
            id = CType(ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkStatDecOOTRejected]", sqlParams), String)
            Me._MarkStatDecOOTRejectedResponseInfo.ErrorCode = "000"
            Me._MarkStatDecOOTRejectedResponseInfo.ErrorMessage = id

        Catch ex As SqlException
            ' The match is on the entire message text. The procedure must raise exactly "001",
            ' "100" or "002"; a code with any extra text falls through to Case Else.
            Dim strError As String = ex.Message
            Select Case strError
                Case "001"
                    Me._MarkStatDecOOTRejectedResponseInfo.ErrorCode = "001"
                    Me._MarkStatDecOOTRejectedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "100"
                    Me._MarkStatDecOOTRejectedResponseInfo.ErrorCode = "100"
                    Me._MarkStatDecOOTRejectedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    Me._MarkStatDecOOTRejectedResponseInfo.ErrorCode = "002"
                    Me._MarkStatDecOOTRejectedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                Case Else
                    ' Unmapped SQL errors pass the server's error number and raw message through
                    ' unchanged, so ErrorCode then holds a number rather than one of the
                    ' three-character codes.
                    Me._MarkStatDecOOTRejectedResponseInfo.ErrorCode = ex.Number
                    Me._MarkStatDecOOTRejectedResponseInfo.ErrorMessage = ex.Message
            End Select

        Catch ex As Exception
            ' "111" covers every non-SqlException thrown inside the Try, including a failure to
            ' cast the scalar result to String.
            Me._MarkStatDecOOTRejectedResponseInfo.ErrorCode = "111"
            Me._MarkStatDecOOTRejectedResponseInfo.ErrorMessage = ex.Message
        Finally
            ' This only clears the local reference. The parameter objects themselves need no
            ' disposal.
            sqlParams = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends every editable ticket field, not just the changed ones, to the edit procedure with the
    ''' operation name "editTicket". A field left blank in _editRequestInfo is therefore written as
    ''' NULL or as its raw value, depending on the rules applied to each parameter below.
    ''' </summary>
    Public Sub EditAllTicketDetails()

        ' Bound 34 gives 35 parameters, indices 0 to 34, matching the assignments below.
        Dim sqlParams() As SqlParameter = New SqlParameter(34) {}

        sqlParams(0) = New SqlParameter("@strOperation", SqlDbType.NVarChar, 100)
        sqlParams(0).Value = "editTicket"

        ' The ticket ID is sent as BigInt here, while the other methods in this class send it as
        ' Int.
        sqlParams(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        sqlParams(1).Value = _editRequestInfo.intTicketID

        sqlParams(2) = New SqlParameter("@nv_WarningNoticeNumber", SqlDbType.NVarChar, 20)
        ' In Visual Basic, comparing Nothing with String.Empty using = gives True. Both an empty
        ' and a missing notice number are therefore sent as NULL, and no null check is needed on
        ' this line.
        sqlParams(2).Value = IIf(_editRequestInfo.nvWarningNoticeNumber = String.Empty, Convert.DBNull, _editRequestInfo.nvWarningNoticeNumber)

        sqlParams(3) = New SqlParameter("@nv_TicketNumber", SqlDbType.NVarChar, 20)
        sqlParams(3).Value = IIf(_editRequestInfo.nvTicketNumber = String.Empty, Convert.DBNull, _editRequestInfo.nvTicketNumber)

        sqlParams(4) = New SqlParameter("@nv_Reg", SqlDbType.NVarChar, 20)
        ' These fields are passed as they stand. An empty string stays empty, and a Nothing value
        ' leaves the parameter without a value, which ADO.NET treats as using the procedure's
        ' default.
        sqlParams(4).Value = _editRequestInfo.nvReg

        sqlParams(5) = New SqlParameter("@int_UserAssignedTo", SqlDbType.Int)
        sqlParams(5).Value = _editRequestInfo.intUserAssignedTo

        sqlParams(6) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
        sqlParams(6).Value = _editRequestInfo.intOrganisationID

        sqlParams(7) = New SqlParameter("@nv_Make", SqlDbType.NVarChar, 50)
        sqlParams(7).Value = _editRequestInfo.nvMake

        sqlParams(8) = New SqlParameter("@nv_Model", SqlDbType.NVarChar, 50)
        sqlParams(8).Value = _editRequestInfo.nvModel

        sqlParams(9) = New SqlParameter("@nv_Colour", SqlDbType.NVarChar, 20)
        sqlParams(9).Value = _editRequestInfo.nvColour

        sqlParams(10) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
        sqlParams(10).Value = _editRequestInfo.intAttendantId

        sqlParams(11) = New SqlParameter("@int_LocationID", SqlDbType.Int)
        sqlParams(11).Value = _editRequestInfo.intLocationId

        sqlParams(12) = New SqlParameter("@int_ContraventionID", SqlDbType.Int)
        sqlParams(12).Value = _editRequestInfo.intContraventionId

        sqlParams(13) = New SqlParameter("@nv_SpecialIndicator", SqlDbType.NVarChar, 50)
        sqlParams(13).Value = IIf(_editRequestInfo.nvSpecialIndicator = String.Empty, Convert.DBNull, _editRequestInfo.nvSpecialIndicator)

        sqlParams(14) = New SqlParameter("@int_Priority", SqlDbType.Int)
        ' Nullable fields map HasValue False to NULL. When a value is present, IIf boxes the
        ' nullable, which yields the underlying number.
        sqlParams(14).Value = IIf(_editRequestInfo.intPriority.HasValue, _editRequestInfo.intPriority, Convert.DBNull)

        sqlParams(15) = New SqlParameter("@dt_DateandTimeIssued", SqlDbType.DateTime)
        sqlParams(15).Value = _editRequestInfo.dtDateandTimeIssued

        sqlParams(16) = New SqlParameter("@nv_BitValues", SqlDbType.NVarChar, 8)
        sqlParams(16).Value = _editRequestInfo.nvBitValues

        sqlParams(17) = New SqlParameter("@nv_ValvePosition", SqlDbType.NVarChar, 50)
        sqlParams(17).Value = _editRequestInfo.nvValvePosition

        sqlParams(18) = New SqlParameter("@nv_AffixedVehicle", SqlDbType.NVarChar, 50)
        sqlParams(18).Value = _editRequestInfo.nvAffixedVehicle

        sqlParams(19) = New SqlParameter("@dt_ObservedFrom", SqlDbType.DateTime)
        sqlParams(19).Value = _editRequestInfo.dtObservedFrom

        sqlParams(20) = New SqlParameter("@int_ObservedMinutes", SqlDbType.Int)
        ' Zero observed minutes is treated as not recorded and sent as NULL, so a real value of 0
        ' cannot be stored through this path.
        sqlParams(20).Value = IIf(_editRequestInfo.intObservedMinutes = 0, Convert.DBNull, _editRequestInfo.intObservedMinutes)

        sqlParams(21) = New SqlParameter("@dt_TaxExpireDate", SqlDbType.DateTime)
        sqlParams(21).Value = IIf(_editRequestInfo.dtTaxExpireDate.HasValue, _editRequestInfo.dtTaxExpireDate, Convert.DBNull)

        sqlParams(22) = New SqlParameter("@int_TaxTypeID", SqlDbType.Int)
        sqlParams(22).Value = IIf(_editRequestInfo.intTaxTypeID.HasValue, _editRequestInfo.intTaxTypeID, Convert.DBNull)

        sqlParams(23) = New SqlParameter("@nv_TaxNumber", SqlDbType.NVarChar, 20)
        ' The explicit Nothing check must come first because calling Equals on a Nothing string
        ' would throw. The combined result matches the empty-to-NULL rule used for the notice and
        ' ticket numbers.
        If (_editRequestInfo.nvTaxNumber IsNot Nothing) Then
            sqlParams(23).Value = IIf(Not _editRequestInfo.nvTaxNumber.Equals(String.Empty), _editRequestInfo.nvTaxNumber, Convert.DBNull)
        Else
            sqlParams(23).Value = Convert.DBNull
        End If

        sqlParams(24) = New SqlParameter("@ntxt_Notes", SqlDbType.NText)
        If (_editRequestInfo.ntxtNotes IsNot Nothing) Then
            sqlParams(24).Value = IIf(Not _editRequestInfo.ntxtNotes.Equals(String.Empty), _editRequestInfo.ntxtNotes, Convert.DBNull)
        Else
            sqlParams(24).Value = Convert.DBNull
        End If


        sqlParams(25) = New SqlParameter("@nv_Type", SqlDbType.NVarChar, 50)
        If (_editRequestInfo.nvType IsNot Nothing) Then
            sqlParams(25).Value = IIf(Not _editRequestInfo.nvType.Equals(String.Empty), _editRequestInfo.nvType, Convert.DBNull)
        Else
            sqlParams(25).Value = Convert.DBNull
        End If

        sqlParams(26) = New SqlParameter("@strPnDSerialNumber", SqlDbType.NVarChar, 100)
        If String.IsNullOrEmpty(_editRequestInfo.strPnDSerialNumber) Then
            ' SqlString.Null and DBNull.Value both reach the server as NULL, so either form works
            ' for these string parameters.
            sqlParams(26).Value = SqlTypes.SqlString.Null
        Else
            sqlParams(26).Value = _editRequestInfo.strPnDSerialNumber
        End If

        sqlParams(27) = New SqlParameter("@dtPnDStartDateTime", SqlDbType.DateTime)
        If _editRequestInfo.dtPnDStartDateTime.HasValue Then
            sqlParams(27).Value = _editRequestInfo.dtPnDStartDateTime
        Else
            sqlParams(27).Value = DBNull.Value
        End If

        sqlParams(28) = New SqlParameter("@dtPnDEndDateTime", SqlDbType.DateTime)
        If _editRequestInfo.dtPnDEndDateTime.HasValue Then
            sqlParams(28).Value = _editRequestInfo.dtPnDEndDateTime
        Else
            sqlParams(28).Value = DBNull.Value
        End If

        sqlParams(29) = New SqlParameter("@monPnDAmount", SqlDbType.Money)
        ' A zero amount is sent as NULL. For example, 0 sends NULL and 2.50 sends 2.50, so a real
        ' zero charge cannot be recorded here.
        If _editRequestInfo.monPnDAmount = 0 Then
            sqlParams(29).Value = DBNull.Value
        Else
            sqlParams(29).Value = _editRequestInfo.monPnDAmount
        End If

        sqlParams(30) = New SqlParameter("@strDBSerialNumber", SqlDbType.NVarChar, 100)
        If String.IsNullOrEmpty(_editRequestInfo.strDBSerialNumber) Then
            sqlParams(30).Value = SqlTypes.SqlString.Null
        Else
            sqlParams(30).Value = _editRequestInfo.strDBSerialNumber
        End If

        sqlParams(31) = New SqlParameter("@dtDBExpiryDateTime", SqlDbType.DateTime)
        If _editRequestInfo.dtDBExpiryDateTime.HasValue Then
            sqlParams(31).Value = _editRequestInfo.dtDBExpiryDateTime
        Else
            sqlParams(31).Value = DBNull.Value
        End If

        ' No size is given, so ADO.NET infers the length from the value assigned.
        sqlParams(32) = New SqlParameter("@nvUpdateTab", SqlDbType.NVarChar)
        sqlParams(32).Value = _editRequestInfo.strUpdateTab

        sqlParams(33) = New SqlParameter("@nv_CaseNumber", SqlDbType.NVarChar, 50)
        If (_editRequestInfo.nvCaseNumber IsNot Nothing) Then
            ' The condition is written the other way round from the lines above but has the same
            ' effect: an empty case number becomes NULL, and any other value is passed through.
            sqlParams(33).Value = IIf(_editRequestInfo.nvCaseNumber.Equals(String.Empty), Convert.DBNull, _editRequestInfo.nvCaseNumber)
        Else
            sqlParams(33).Value = Convert.DBNull
        End If

        sqlParams(34) = New SqlParameter("@dt_CaseHearingDate", SqlDbType.DateTime)
        If _editRequestInfo.dtCaseHearingDate.HasValue Then
            ' .Value unwraps the nullable explicitly. The other date fields pass the nullable
            ' itself and rely on boxing to give the same result.
            sqlParams(34).Value = _editRequestInfo.dtCaseHearingDate.Value
        Else
            sqlParams(34).Value = Convert.DBNull
        End If

        Try
            ' ExecuteNonQuery returns nothing that is used here, so success is reported with a
            ' fixed sentence instead of a value returned by the procedure.
            ExecuteNonQuery(BO_Common.strConnStr, CommandType.StoredProcedure, "[DBO].[GTKT_SP_EditTicket]", sqlParams)
            Me._editResponseInfo.ErrorCode = "000"
            Me._editResponseInfo.ErrorMessage = "Ticket details updated successfully."

        Catch ex As SqlException
            ' The codes differ per procedure. Here "001" means a duplicate PVT or warning notice
            ' number, while "002" means the cancellation that MarkStatDecOOTRejected reports as
            ' "001".
            Dim strError As String = ex.Message
            Select Case strError
                Case "001"
                    Me._editResponseInfo.ErrorCode = "001"
                    Me._editResponseInfo.ErrorMessage = "This PVT Number/Warning Notice Number has already been added by another user, either while you were setting up the action, or previously. This operation has been stopped. Please check the PVT history of this PVT to determine what action has been taken."
                Case "002"
                    Me._editResponseInfo.ErrorCode = "002"
                    Me._editResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "003"
                    Me._editResponseInfo.ErrorCode = "003"
                    Me._editResponseInfo.ErrorMessage = "The HandHeld Id you have entered is not present in the database. Please enter valid Handheld Id."
                Case Else
                    Me._editResponseInfo.ErrorCode = ex.Number
                    Me._editResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            Me._editResponseInfo.ErrorCode = "111"
            Me._editResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParams = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Records a ticket's vehicle as marked for removal. It sends the usual attendant, stage, event
    ''' and reason fields plus an additional charge, a VSR code, the assigned pound, the assigned
    ''' enforcement vehicle and a locale ID. The procedure's scalar result is returned in
    ''' ErrorMessage on success.
    ''' </summary>
    Public Sub VehicleMarkedForRemoval()

        Dim sqlParams() As SqlParameter = New SqlParameter(10) {}

        sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParams(0).Value = _VehicleMarkedForRemovalRequestInfo.intAttendantID

        sqlParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParams(1).Value = _VehicleMarkedForRemovalRequestInfo.intTicketID

        sqlParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParams(2).Value = _VehicleMarkedForRemovalRequestInfo.intStageID

        sqlParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParams(3).Value = _VehicleMarkedForRemovalRequestInfo.dtEventDateTime

        sqlParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParams(4).Value = _VehicleMarkedForRemovalRequestInfo.strNotes

        sqlParams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Same rule as the other reason IDs: 0 is sent as NULL.
        sqlParams(5).Value = IIf(_VehicleMarkedForRemovalRequestInfo.intReasonID = 0, Convert.DBNull, _VehicleMarkedForRemovalRequestInfo.intReasonID)

        sqlParams(6) = New SqlParameter("@monAdditionalCharge", SqlDbType.Money)
        ' Unlike the amount in EditAllTicketDetails, a zero charge is sent as 0, not NULL.
        sqlParams(6).Value = _VehicleMarkedForRemovalRequestInfo.monAdditionalCharge

        sqlParams(7) = New SqlParameter("@nvVSRCode", SqlDbType.NVarChar, 10)
        sqlParams(7).Value = _VehicleMarkedForRemovalRequestInfo.nvVSRCode

        sqlParams(8) = New SqlParameter("@intAssignedPound", SqlDbType.Int)
        sqlParams(8).Value = _VehicleMarkedForRemovalRequestInfo.intAssignedPound

        sqlParams(9) = New SqlParameter("@intAssignedEnforcementVehicle", SqlDbType.Int)
        sqlParams(9).Value = _VehicleMarkedForRemovalRequestInfo.intAssignedEnforcementVehicle

        sqlParams(10) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        sqlParams(10).Value = _VehicleMarkedForRemovalRequestInfo.nvLocaleID


        Try
            Dim id As String = ""
            id = CType(ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_VehicleMarkedForRemoval]", sqlParams), String)
            Me._VehicleMarkedForRemovalResponseInfo.ErrorCode = "000"
            Me._VehicleMarkedForRemovalResponseInfo.ErrorMessage = id

        Catch ex As SqlException
            Dim strError As String = ex.Message
            Select Case strError
                Case "002"
                    Me._VehicleMarkedForRemovalResponseInfo.ErrorCode = "002"
                    ' These handlers store short identifier strings rather than readable
                    ' sentences, so the caller is responsible for turning them into display text.
                    Me._VehicleMarkedForRemovalResponseInfo.ErrorMessage = "WSFinishStateMovedState"
                Case "003"
                    Me._VehicleMarkedForRemovalResponseInfo.ErrorCode = "003"
                    Me._VehicleMarkedForRemovalResponseInfo.ErrorMessage = "RemovalStageNotMatching"
                Case Else
                    ' A "001" error carries detail after the code, so it never matches a
                    ' whole-message Case and is caught here by its prefix instead. Substring(4)
                    ' removes the four-character "001-" prefix; for example, "001-Pound full"
                    ' gives the message "Pound full".
                    If ex.Message.StartsWith("001-") Then
                        Me._VehicleMarkedForRemovalResponseInfo.ErrorCode = "001"
                        Me._VehicleMarkedForRemovalResponseInfo.ErrorMessage = ex.Message.Substring(4)
                    Else
                        ' Any other SQL error passes through with the server's error number and
                        ' raw message.
                        Me._VehicleMarkedForRemovalResponseInfo.ErrorCode = ex.Number
                        Me._VehicleMarkedForRemovalResponseInfo.ErrorMessage = ex.Message
                    End If
            End Select

        Catch ex As Exception
            Me._VehicleMarkedForRemovalResponseInfo.ErrorCode = "111"
            Me._VehicleMarkedForRemovalResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParams = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Records a ticket's vehicle as received. It reads its input through the
    ''' VehicleReceivedRequestInfo property rather than a field and sends seven parameters, with
    ''' bound 7 leaving index 7 unassigned. The procedure's scalar result is returned in
    ''' ErrorMessage on success.
    ''' </summary>
    Public Sub VehicleReceived()

        Dim sqlParams() As SqlParameter = New SqlParameter(7) {}

        sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        sqlParams(0).Value = Me.VehicleReceivedRequestInfo.intAttendantID

        sqlParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        sqlParams(1).Value = Me.VehicleReceivedRequestInfo.intTicketID

        sqlParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        sqlParams(2).Value = Me.VehicleReceivedRequestInfo.intStageID

        sqlParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        sqlParams(3).Value = Me.VehicleReceivedRequestInfo.dtEventDateTime

        sqlParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        sqlParams(4).Value = Me.VehicleReceivedRequestInfo.strNotes

        sqlParams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL, as in the other stage-change methods.
        sqlParams(5).Value = IIf(Me.VehicleReceivedRequestInfo.intReasonID = 0, Convert.DBNull, Me.VehicleReceivedRequestInfo.intReasonID)

        sqlParams(6) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        sqlParams(6).Value = Me.VehicleReceivedRequestInfo.nvLocaleID


        Try
            Dim id As String = ""
            id = CType(ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_VehicleReceived]", sqlParams), String)
            ' Visual Basic identifiers are case-insensitive, so the lowercase r in this field name
            ' refers to the same member however it is capitalised elsewhere.
            Me._VehiclereceivedResponseInfo.ErrorCode = "000"
            Me._VehiclereceivedResponseInfo.ErrorMessage = id

        Catch ex As SqlException
            Dim strError As String = ex.Message
            ' All three known codes map to identifier strings, as in VehicleMarkedForRemoval. Here
            ' "001" is an exact match, not a prefix.
            Select Case strError
                Case "001"
                    Me._VehiclereceivedResponseInfo.ErrorCode = "001"
                    Me._VehiclereceivedResponseInfo.ErrorMessage = "WSACtionNotPermEnRouteToPound"
                Case "002"
                    Me._VehiclereceivedResponseInfo.ErrorCode = "002"
                    Me._VehiclereceivedResponseInfo.ErrorMessage = "WSFinishStateMovedState"
                Case "003"
                    Me._VehiclereceivedResponseInfo.ErrorCode = "003"
                    Me._VehiclereceivedResponseInfo.ErrorMessage = "WSVehicleMarkedReceivedAtPound"
                Case Else
                    Me._VehiclereceivedResponseInfo.ErrorCode = ex.Number
                    Me._VehiclereceivedResponseInfo.ErrorMessage = ex.Message
            End Select

        Catch ex As Exception
            ' Non-SQL exceptions are reported as "111" with their message, the same convention
            ' used by the other three methods.
            Me._VehiclereceivedResponseInfo.ErrorCode = "111"
            Me._VehiclereceivedResponseInfo.ErrorMessage = ex.Message
        Finally
            sqlParams = Nothing
        End Try
    End Sub
End Class
End Namespace
