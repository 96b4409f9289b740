' Cancels tickets, cancels them while sending a letter to a driver address, and edits two groups
' of ticket fields. Each method fills a parameter array from a request object held on the class
' and runs one stored procedure through SqlHelper. The caller must fill the matching request field
' first (_cancelRequestInfo, _cancelAndSendLetterRequestInfo or _editRequestInfo), call the
' method, and then read ErrorCode and ErrorMessage from the matching response field. ErrorCode
' "000" means success. The procedures report business conflicts by raising SQL errors whose
' message text is a short code such as "001", which each method maps to its own code and message;
' other SQL errors pass through their number and message, and any other exception becomes "111".
' Blank or zero optional inputs are mostly sent as database NULL.
Imports SharedFunctions
Imports torriZa.DAL
Imports torriZa.DAL.SqlHelper
Imports torriZa.exceptionHandler.clsExceptionHandler
Imports System.Data.SqlClient
Imports System.Configuration

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable
    'Declaration of Parated classes objects.

    ' <summary>
    ' Cancel ticket
    ' </summary>
    Public Function cancelTicket() As Boolean
        ' The @ names must match the parameters of GTKT_SP_CancelTicket, because SqlHelper sends
        ' them to a stored procedure by name.
        Dim arParams(13) As System.Data.SqlClient.SqlParameter
        ' Holds the procedure's scalar result, which becomes the success message handed back to
        ' the caller.
        Dim cancel As String
        arParams(0) = New System.Data.SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        arParams(0).Value = _cancelRequestInfo.intTicketID
        arParams(1) = New System.Data.SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(1).Value = _cancelRequestInfo.intAttendantID
        arParams(2) = New System.Data.SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        arParams(2).Value = _cancelRequestInfo.strAddNote

        arParams(3) = New System.Data.SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 means no reason was chosen and is sent as NULL; for example, 0 sends
        ' NULL and 7 sends 7. IIf returns Object, so DBNull and the integer can share one
        ' expression, and it evaluates both branches before choosing.
        arParams(3).Value = IIf(_cancelRequestInfo.intCancelReason = 0, DBNull.Value, _cancelRequestInfo.intCancelReason)
        arParams(4) = New System.Data.SqlClient.SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arParams(4).Value = _cancelRequestInfo.dtEventDateTime
        arParams(5) = New System.Data.SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        arParams(5).Value = _cancelRequestInfo.intStageID
        arParams(6) = New System.Data.SqlClient.SqlParameter("@nvDesc", SqlDbType.NVarChar, 200)
        ' Nothing and empty text both become NULL, so a blank description is stored as no value
        ' rather than as a zero-length string.
        If Not IsNothing(_cancelRequestInfo.nvDesc) AndAlso _cancelRequestInfo.nvDesc <> String.Empty Then
            arParams(6).Value = _cancelRequestInfo.nvDesc
        Else
            arParams(6).Value = DBNull.Value
        End If
        arParams(7) = New System.Data.SqlClient.SqlParameter("@nvStatus", SqlDbType.NVarChar, 100)
        ' Status follows the same rule as the description: Nothing or blank is sent as NULL.
        If Not IsNothing(_cancelRequestInfo.nvStatus) AndAlso _cancelRequestInfo.nvStatus <> String.Empty Then
            arParams(7).Value = _cancelRequestInfo.nvStatus
        Else
            arParams(7).Value = DBNull.Value
        End If
        arParams(8) = New System.Data.SqlClient.SqlParameter("@intEventType", SqlDbType.Int)
        ' Event type and event description codes follow the reason ID rule: 0 goes as NULL and any
        ' other value is passed through.
        If Not IsNothing(_cancelRequestInfo.intEventType) AndAlso _cancelRequestInfo.intEventType <> 0 Then
            arParams(8).Value = _cancelRequestInfo.intEventType
        Else
            arParams(8).Value = DBNull.Value
        End If
        arParams(9) = New System.Data.SqlClient.SqlParameter("@intEventDesc", SqlDbType.Int)
        If Not IsNothing(_cancelRequestInfo.intEventDesc) AndAlso _cancelRequestInfo.intEventDesc <> 0 Then
            arParams(9).Value = _cancelRequestInfo.intEventDesc
        Else
            arParams(9).Value = DBNull.Value
        End If
        'Print configuration details.
        arParams(10) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        ' The payment flag is passed as given; only Nothing is turned into NULL, so False is still
        ' sent as a real bit value.
        If Not IsNothing(_cancelRequestInfo.bitPayment) Then
            arParams(10).Value = _cancelRequestInfo.bitPayment
        Else
            arParams(10).Value = DBNull.Value
        End If

        arParams(11) = New SqlParameter("@isBulkAction", SqlDbType.Bit)
        ' The bulk-action flag uses the same Nothing-to-NULL rule as the payment flag.
        If Not IsNothing(_cancelRequestInfo.isBulkAction) Then
            arParams(11).Value = _cancelRequestInfo.isBulkAction
        Else
            arParams(11).Value = DBNull.Value
        End If
        arParams(12) = New System.Data.SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        ' Locale is passed unchanged, without NULL mapping, in a parameter declared at 10
        ' characters.
        arParams(12).Value = _cancelRequestInfo.nvLocaleID
        Try
            ' ExecuteScalar returns the first column of the first row the procedure selects.
            ' Convert.ToString turns a missing or NULL result into an empty string instead of
            ' throwing, so success does not depend on the procedure selecting anything.
            cancel = Convert.ToString(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_CancelTicket]", arParams))
            'Cancellation Sucess handled
            _cancelResponseInfo.ErrorCode = "000"
            ' On success the procedure's scalar text is handed back as the message, so the caller
            ' gets whatever the procedure selected, not fixed text.
            _cancelResponseInfo.ErrorMessage = cancel
            Return True
        Catch ex As SqlException
            'A rich text message is shown on the UI instead of an alert message.
            Dim strSQLExceptionMessage = ex.Message
            '"001" error code for the scenario if PCN already got cancelled by some other user during the ongoing opeartion.
            If strSQLExceptionMessage = "001" Then
                ' The match is on the whole exception message, so only an error raised with the
                ' exact text "001" reaches this branch; any extra wording falls to the generic
                ' branch.
                _cancelResponseInfo.ErrorCode = "001"
                ' The cancel methods set short identifiers such as this one as the message, unlike
                ' the edit methods below, which set full sentences.
                _cancelResponseInfo.ErrorMessage = "PCNCancelled" 'A richtext alert will be thrown on UI for this error code.
                '"002" error code for the scenario if letter already got sent by some other user during the ongoing opeartion.
            ElseIf strSQLExceptionMessage = "002" Then
                _cancelResponseInfo.ErrorCode = "002"
                ' In this method "002" maps to WSAssinTicketError2, while cancelandSendLetter maps
                ' the same code to ActionNotPermitted.
                _cancelResponseInfo.ErrorMessage = "WSAssinTicketError2"
            ElseIf strSQLExceptionMessage = "100" Then
                _cancelResponseInfo.ErrorCode = "100"
                ' Code "100" maps to OperationNotpermitted in both cancel methods.
                _cancelResponseInfo.ErrorMessage = "OperationNotpermitted"
            Else
                ' Any other SQL error passes through its server error number and raw message, so
                ' callers can tell it from the three-digit codes only by value.
                _cancelResponseInfo.ErrorCode = ex.Number
                _cancelResponseInfo.ErrorMessage = ex.Message
            End If
            ' False tells the caller to read the response fields for the reason, and each catch
            ' path fills them before it returns.
            Return False
        Catch ex As Exception
            ' An exception that is not a SqlException is reported under the fixed code "111" with
            ' its own message.
            _cancelResponseInfo.ErrorCode = "111"
            _cancelResponseInfo.ErrorMessage = ex.Message
            Return False
        Finally
            arParams = Nothing
        End Try

    End Function

    ' <summary>
    ' Cancel and send letter
    ' </summary>
    Public Function cancelandSendLetter() As Boolean
        ' Fifteen slots, 0 to 14, all filled: ticket and cancel details first, then the driver's
        ' name, five address lines, postcode and country, then the locale.
        Dim arParams(14) As System.Data.SqlClient.SqlParameter
        Dim result As String
        arParams(0) = New System.Data.SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        arParams(0).Value = _cancelAndSendLetterRequestInfo.intTicketID
        arParams(1) = New System.Data.SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(1).Value = _cancelAndSendLetterRequestInfo.intAttendantID
        arParams(2) = New System.Data.SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        arParams(2).Value = _cancelAndSendLetterRequestInfo.strAddNote

        ' This procedure names the parameter @intCancelReasonId, unlike @intReasonID in
        ' cancelTicket; the same rule of 0 meaning NULL applies.
        arParams(3) = New System.Data.SqlClient.SqlParameter("@intCancelReasonId", SqlDbType.Int)
        arParams(3).Value = IIf(_cancelAndSendLetterRequestInfo.intCancelReason = 0, DBNull.Value, _cancelAndSendLetterRequestInfo.intCancelReason)
        arParams(4) = New System.Data.SqlClient.SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arParams(4).Value = _cancelAndSendLetterRequestInfo.dtEventDateTime
        arParams(5) = New System.Data.SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        arParams(5).Value = _cancelAndSendLetterRequestInfo.intStageID



        arParams(6) = New System.Data.SqlClient.SqlParameter("@nvDriverName", SqlDbType.NVarChar, 200)
        arParams(6).Value = IIf(String.IsNullOrEmpty(_cancelAndSendLetterRequestInfo.strDriverName), DBNull.Value, _cancelAndSendLetterRequestInfo.strDriverName)
        arParams(7) = New System.Data.SqlClient.SqlParameter("@nvDriverAddress1", SqlDbType.NVarChar, 200)
        arParams(7).Value = IIf(String.IsNullOrEmpty(_cancelAndSendLetterRequestInfo.strDriverAddress1), DBNull.Value, _cancelAndSendLetterRequestInfo.strDriverAddress1)
        arParams(8) = New System.Data.SqlClient.SqlParameter("@nvDriverAddress2", SqlDbType.NVarChar, 200)
        arParams(8).Value = IIf(String.IsNullOrEmpty(_cancelAndSendLetterRequestInfo.strDriverAddress2), DBNull.Value, _cancelAndSendLetterRequestInfo.strDriverAddress2)
        arParams(9) = New System.Data.SqlClient.SqlParameter("@nvDriverAddress3", SqlDbType.NVarChar, 200)
        arParams(9).Value = IIf(String.IsNullOrEmpty(_cancelAndSendLetterRequestInfo.strDriverAddress3), DBNull.Value, _cancelAndSendLetterRequestInfo.strDriverAddress3)
        arParams(10) = New System.Data.SqlClient.SqlParameter("@nvDriverAddress4", SqlDbType.NVarChar, 200)
        arParams(10).Value = IIf(String.IsNullOrEmpty(_cancelAndSendLetterRequestInfo.strDriverAddress4), DBNull.Value, _cancelAndSendLetterRequestInfo.strDriverAddress4)
        arParams(11) = New System.Data.SqlClient.SqlParameter("@nvDriverAddress5", SqlDbType.NVarChar, 200)
        arParams(11).Value = IIf(String.IsNullOrEmpty(_cancelAndSendLetterRequestInfo.strDriverAddress5), DBNull.Value, _cancelAndSendLetterRequestInfo.strDriverAddress5)
        arParams(12) = New System.Data.SqlClient.SqlParameter("@nvDriverPostcode", SqlDbType.NVarChar, 200)
        arParams(12).Value = IIf(String.IsNullOrEmpty(_cancelAndSendLetterRequestInfo.strDriverPostcode), DBNull.Value, _cancelAndSendLetterRequestInfo.strDriverPostcode)
        arParams(13) = New System.Data.SqlClient.SqlParameter("@nvDriverCountry", SqlDbType.NVarChar, 200)
        arParams(13).Value = IIf(String.IsNullOrEmpty(_cancelAndSendLetterRequestInfo.strDriverCountry), DBNull.Value, _cancelAndSendLetterRequestInfo.strDriverCountry)
        arParams(14) = New System.Data.SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(14).Value = _cancelAndSendLetterRequestInfo.nvLocaleID
        Try
            ' The scalar result is handled as in cancelTicket: a NULL or missing value becomes an
            ' empty success message.
            result = Convert.ToString(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_CancelAndSendLetter]", arParams))
            _cancelAndsendLetterResponceInfo.ErrorCode = "000"
            _cancelAndsendLetterResponceInfo.ErrorMessage = result
            Return True
        Catch ex As SqlException
            'A rich text message is shown on the UI instead of an alert message.
            Dim strSQLExceptionMessage = ex.Message
            '"001" error code for the scenario if PCN already got cancelled by some other user during the ongoing opeartion.
            If strSQLExceptionMessage = "001" Then
                _cancelAndsendLetterResponceInfo.ErrorCode = "001"
                _cancelAndsendLetterResponceInfo.ErrorMessage = "PCNCancelled" 'A richtext alert will be thrown on UI for this error code.
                '"002" error code for the scenario if letter already got sent by some other user during the ongoing opeartion.
            ElseIf strSQLExceptionMessage = "002" Then
                _cancelAndsendLetterResponceInfo.ErrorCode = "002"
                ' Here "002" yields ActionNotPermitted, a different identifier from the one
                ' cancelTicket uses for the same code.
                _cancelAndsendLetterResponceInfo.ErrorMessage = "ActionNotPermitted"
            ElseIf strSQLExceptionMessage = "100" Then
                _cancelAndsendLetterResponceInfo.ErrorCode = "100"
                _cancelAndsendLetterResponceInfo.ErrorMessage = "OperationNotpermitted"
            Else
                _cancelAndsendLetterResponceInfo.ErrorCode = ex.Number
                _cancelAndsendLetterResponceInfo.ErrorMessage = ex.Message
            End If
            ' Return Nothing in a Boolean function yields False, so callers see False here just as
            ' in cancelTicket.
            Return Nothing
        Catch ex As Exception
            _cancelAndsendLetterResponceInfo.ErrorCode = "111"
            _cancelAndsendLetterResponceInfo.ErrorMessage = ex.Message
            Return Nothing
        Finally
            arParams = Nothing
        End Try

    End Function

    ' <summary>
    ' Edits a Ticket Top Pane information.
    ' </summary>
    ' <remarks>
    ' Ticket TopPane details updated successfully.
    ' </remarks>
    Public Sub editTicketTopPane()
        ' @strOperation names the operation, and editTicketOverview calls the same
        ' GTKT_SP_EditTicket procedure with "editTicketOverview" and a larger parameter set. Both
        ' methods report through the shared _editResponseInfo.
        Dim arParams(5) As System.Data.SqlClient.SqlParameter

        arParams(0) = New System.Data.SqlClient.SqlParameter("@strOperation", SqlDbType.NVarChar, 100)
        arParams(0).Value = "editTicketTopPane"
        ' The ticket ID goes as BigInt in both edit methods, while the cancel methods send it as
        ' Int.
        arParams(1) = New System.Data.SqlClient.SqlParameter("@int_TicketID", SqlDbType.BigInt)
        arParams(1).Value = _editRequestInfo.intTicketID
        arParams(2) = New System.Data.SqlClient.SqlParameter("@nv_WarningNoticeNumber", SqlDbType.NVarChar, 20)
        ' In Visual Basic, comparing a string to String.Empty with = is also True when the string
        ' is Nothing, so both unset and blank numbers become NULL.
        arParams(2).Value = IIf(_editRequestInfo.nvWarningNoticeNumber = String.Empty, Convert.DBNull, _editRequestInfo.nvWarningNoticeNumber)
        arParams(3) = New System.Data.SqlClient.SqlParameter("@nv_TicketNumber", SqlDbType.NVarChar, 20)
        arParams(3).Value = IIf(_editRequestInfo.nvTicketNumber = String.Empty, Convert.DBNull, _editRequestInfo.nvTicketNumber)
        arParams(4) = New System.Data.SqlClient.SqlParameter("@nv_Reg", SqlDbType.NVarChar, 20)
        ' Registration has no NULL mapping, so blank text is sent as it is.
        arParams(4).Value = _editRequestInfo.nvReg
        arParams(5) = New System.Data.SqlClient.SqlParameter("@int_UserAssignedTo", SqlDbType.Int)
        arParams(5).Value = _editRequestInfo.intUserAssignedTo
        Try
            ' ExecuteNonquery ignores any rows the procedure returns, so success is signalled only
            ' by the absence of an exception.
            SqlHelper.ExecuteNonquery(BO_Common.strConnStr, CommandType.StoredProcedure, "[DBO].[GTKT_SP_EditTicket]", arParams)
            _editResponseInfo.ErrorCode = "000"
            ' Unlike the cancel methods, the success message is fixed text, and nothing is read
            ' back from the database.
            _editResponseInfo.ErrorMessage = "PCN details updated successfully."

        Catch ex As SqlException
            'A rich text message is shown on the UI instead of an alert message.
            Dim strSQLExceptionMessage = ex.Message
            ' For this operation, "001" means the warning notice or ticket number is already in
            ' use and "002" means another user cancelled the ticket in the meantime. The full
            ' sentences set here are the text the caller shows.
            Select Case strSQLExceptionMessage
                Case "001"
                    _editResponseInfo.ErrorCode = "001"
                    _editResponseInfo.ErrorMessage = "This PVT Number/Warning Notice Number has already been added by another user, either while you were setting up the action, or previously. This operation has been stopped. Please check the PVT history of this PVT to determine what action has been taken."
                Case "002"
                    _editResponseInfo.ErrorCode = "002"
                    _editResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case Else
                    _editResponseInfo.ErrorCode = ex.Number
                    _editResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            ' This method is a Sub and returns nothing, so the caller must check ErrorCode after
            ' every call; "111" marks a failure that was not a SqlException.
            _editResponseInfo.ErrorCode = "111"
            _editResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try

    End Sub

    '==========================================================================================
    ' <summary>
    ' Edits a Ticket overview information.
    ' </summary>
    ' <remarks>
    ' PCN details updated successfully.
    ' </remarks>
    ' =========================================================================================

    Public Sub editTicketOverview()
        ' Thirty slots, 0 to 29, all filled, covering vehicle, attendant, location, contravention,
        ' timing, charges, owner address and assignment.
        Dim arParams(29) As System.Data.SqlClient.SqlParameter

        arParams(0) = New System.Data.SqlClient.SqlParameter("@strOperation", SqlDbType.NVarChar, 100)
        arParams(0).Value = "editTicketOverview"
        arParams(1) = New System.Data.SqlClient.SqlParameter("@int_TicketID", SqlDbType.BigInt)
        arParams(1).Value = _editRequestInfo.intTicketID
        arParams(2) = New System.Data.SqlClient.SqlParameter("@nv_Make", SqlDbType.NVarChar, 50)
        arParams(2).Value = IIf(_editRequestInfo.nvMake = String.Empty, Convert.DBNull, _editRequestInfo.nvMake)
        arParams(3) = New System.Data.SqlClient.SqlParameter("@nv_Model", SqlDbType.NVarChar, 50)
        arParams(3).Value = IIf(_editRequestInfo.nvModel = String.Empty, Convert.DBNull, _editRequestInfo.nvModel)
        arParams(4) = New System.Data.SqlClient.SqlParameter("@nv_Colour", SqlDbType.NVarChar, 20)
        arParams(4).Value = IIf(_editRequestInfo.nvColour = String.Empty, Convert.DBNull, _editRequestInfo.nvColour)
        arParams(5) = New System.Data.SqlClient.SqlParameter("@int_AttendantID", SqlDbType.Int)
        arParams(5).Value = _editRequestInfo.intAttendantId
        arParams(6) = New System.Data.SqlClient.SqlParameter("@int_LocationID", SqlDbType.Int)
        arParams(6).Value = _editRequestInfo.intLocationId
        arParams(7) = New System.Data.SqlClient.SqlParameter("@int_ContraventionID", SqlDbType.Int)
        arParams(7).Value = _editRequestInfo.intContraventionId
        arParams(8) = New System.Data.SqlClient.SqlParameter("@nv_SpecialIndicator", SqlDbType.NVarChar, 50)
        arParams(8).Value = IIf(_editRequestInfo.nvSpecialIndicator = String.Empty, Convert.DBNull, _editRequestInfo.nvSpecialIndicator)
        arParams(9) = New System.Data.SqlClient.SqlParameter("@int_Priority", SqlDbType.Int)
        ' Priority is nullable. HasValue False sends NULL, so a cleared priority stays distinct
        ' from priority 0, which is sent as 0.
        arParams(9).Value = IIf(_editRequestInfo.intPriority.HasValue, _editRequestInfo.intPriority, Convert.DBNull)
        arParams(10) = New System.Data.SqlClient.SqlParameter("@dt_DateandTimeIssued", SqlDbType.DateTime)
        arParams(10).Value = _editRequestInfo.dtDateandTimeIssued
        arParams(11) = New System.Data.SqlClient.SqlParameter("@nv_BitValues", SqlDbType.NVarChar, 8)
        ' This value is sent as text of up to 8 characters, and Nothing or blank becomes NULL.
        arParams(11).Value = IIf(_editRequestInfo.nvBitValues = String.Empty, Convert.DBNull, _editRequestInfo.nvBitValues)
        arParams(12) = New System.Data.SqlClient.SqlParameter("@nv_ValvePosition", SqlDbType.NVarChar, 50)
        arParams(12).Value = IIf(_editRequestInfo.nvValvePosition = String.Empty, Convert.DBNull, _editRequestInfo.nvValvePosition)
        arParams(13) = New System.Data.SqlClient.SqlParameter("@nv_AffixedVehicle", SqlDbType.NVarChar, 50)
        arParams(13).Value = IIf(_editRequestInfo.nvAffixedVehicle = String.Empty, Convert.DBNull, _editRequestInfo.nvAffixedVehicle)
        arParams(14) = New System.Data.SqlClient.SqlParameter("@dt_ObservedFrom", SqlDbType.DateTime)
        arParams(14).Value = _editRequestInfo.dtObservedFrom
        arParams(15) = New System.Data.SqlClient.SqlParameter("@int_ObservedMinutes", SqlDbType.Int)
        ' Zero observed minutes is treated as not set and sent as NULL; for example, 15 sends 15
        ' and 0 sends NULL.
        arParams(15).Value = IIf(_editRequestInfo.intObservedMinutes = 0, Convert.DBNull, _editRequestInfo.intObservedMinutes)
        arParams(16) = New System.Data.SqlClient.SqlParameter("@bit_TaxDisplayed", SqlDbType.Bit)
        ' The tax flag, and the three money amounts below it, are passed unchanged with no NULL
        ' mapping, so False or 0 is stored as a real value.
        arParams(16).Value = _editRequestInfo.boolTaxDisplayed
        arParams(17) = New System.Data.SqlClient.SqlParameter("@nv_HandHeldID", SqlDbType.NVarChar, 50)
        ' Blank maps to NULL. An ID that is given but not found makes the procedure raise "001",
        ' which is handled in the catch below.
        arParams(17).Value = IIf(_editRequestInfo.nvHandHeld = String.Empty, Convert.DBNull, _editRequestInfo.nvHandHeld)
        arParams(18) = New System.Data.SqlClient.SqlParameter("@mon_ContraventionCost", SqlDbType.Money)
        arParams(18).Value = _editRequestInfo.monContraventionCost
        arParams(19) = New System.Data.SqlClient.SqlParameter("@mon_AdditionalCharge", SqlDbType.Money)
        arParams(19).Value = _editRequestInfo.monAdditionalCharge
        arParams(20) = New System.Data.SqlClient.SqlParameter("@mon_BalanceOutstanding", SqlDbType.Money)
        arParams(20).Value = _editRequestInfo.monBalanceOutstanding
        arParams(21) = New System.Data.SqlClient.SqlParameter("@nv_VehicleOwnerName", SqlDbType.NVarChar, 100)
        ' The owner name and address lines use the = String.Empty test, so Nothing and blank
        ' become NULL, as the driver fields do in cancelandSendLetter.
        arParams(21).Value = IIf(_editRequestInfo.nvVehicleOwnerName = String.Empty, Convert.DBNull, _editRequestInfo.nvVehicleOwnerName)
        arParams(22) = New System.Data.SqlClient.SqlParameter("@nv_VehicleOwnerAddr1", SqlDbType.NVarChar, 100)
        arParams(22).Value = IIf(_editRequestInfo.nvVehicleOwnerAddr1 = String.Empty, Convert.DBNull, _editRequestInfo.nvVehicleOwnerAddr1)
        arParams(23) = New System.Data.SqlClient.SqlParameter("@nv_VehicleOwnerAddr2", SqlDbType.NVarChar, 100)
        arParams(23).Value = IIf(_editRequestInfo.nvVehicleOwnerAddr2 = String.Empty, Convert.DBNull, _editRequestInfo.nvVehicleOwnerAddr2)
        arParams(24) = New System.Data.SqlClient.SqlParameter("@nv_VehicleOwnerAddr3", SqlDbType.NVarChar, 100)
        arParams(24).Value = IIf(_editRequestInfo.nvVehicleOwnerAddr3 = String.Empty, Convert.DBNull, _editRequestInfo.nvVehicleOwnerAddr3)
        arParams(25) = New System.Data.SqlClient.SqlParameter("@nv_VehicleOwnerAddr4", SqlDbType.NVarChar, 100)
        arParams(25).Value = IIf(_editRequestInfo.nvVehicleOwnerAddr4 = String.Empty, Convert.DBNull, _editRequestInfo.nvVehicleOwnerAddr4)
        arParams(26) = New System.Data.SqlClient.SqlParameter("@nv_VehicleOwnerAddr5", SqlDbType.NVarChar, 100)
        arParams(26).Value = IIf(_editRequestInfo.nvVehicleOwnerAddr5 = String.Empty, Convert.DBNull, _editRequestInfo.nvVehicleOwnerAddr5)
        arParams(27) = New System.Data.SqlClient.SqlParameter("@nv_VehicleOwnerPostCode", SqlDbType.NVarChar, 100)
        arParams(27).Value = IIf(_editRequestInfo.nvVehicleOwnerPostCode = String.Empty, Convert.DBNull, _editRequestInfo.nvVehicleOwnerPostCode)
        arParams(28) = New System.Data.SqlClient.SqlParameter("@nv_VehicleOwnerCountry", SqlDbType.NVarChar, 100)
        arParams(28).Value = IIf(_editRequestInfo.nvVehicleOwnerCountry = String.Empty, Convert.DBNull, _editRequestInfo.nvVehicleOwnerCountry)
        arParams(29) = New System.Data.SqlClient.SqlParameter("@int_UserAssignedTo", SqlDbType.Int)
        ' Assignment has no NULL mapping, so 0 is sent as 0.
        arParams(29).Value = _editRequestInfo.intUserAssignedTo

        Try
            SqlHelper.ExecuteNonquery(BO_Common.strConnStr, CommandType.StoredProcedure, "[DBO].[GTKT_SP_EditTicket]", arParams)
            _editResponseInfo.ErrorCode = "000"
            _editResponseInfo.ErrorMessage = "PCN details updated successfully."

        Catch ex As SqlException
            Dim strSQLExceptionMessage = ex.Message
            'A rich text message is shown on the UI instead of an alert message.
            'Hand Held ID Check
            Select Case strSQLExceptionMessage
                Case "001"
                    ' The procedure's "001" is reported as "003" here. A caller reading the shared
                    ' _editResponseInfo can then tell the unknown-handheld case apart from the
                    ' duplicate-number "001" of editTicketTopPane.
                    _editResponseInfo.ErrorCode = "003"
                    _editResponseInfo.ErrorMessage = "The HandHeld Id you have entered is not present in the database. Please enter valid Handheld Id."
                Case "002"
                    ' "002" keeps the same code and cancelled-meanwhile text as editTicketTopPane.
                    _editResponseInfo.ErrorCode = "002"
                    _editResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case Else
                    ' Other SQL errors pass through their number and message, as in
                    ' editTicketTopPane.
                    _editResponseInfo.ErrorCode = ex.Number
                    _editResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            ' A failure that is not a SqlException gets "111" with its message, and no other state
            ' changes.
            _editResponseInfo.ErrorCode = "111"
            _editResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try

    End Sub

End Class
End Namespace
