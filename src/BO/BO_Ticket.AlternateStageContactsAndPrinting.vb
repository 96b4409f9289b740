' Each method here reads one request-info field of BO_Ticket and maps its values into a
' SqlParameter array. It then runs one stored procedure through SqlHelper.ExecuteScalar on
' BO_Common.strConnStr and writes the result into the matching response-info field, which the
' caller must read afterwards. On success ErrorCode is "000" and ErrorMessage holds the scalar
' returned by the procedure, cast to String. When the procedure raises an error whose message is a
' short code such as "001", that code is translated into a fixed key string. Any other
' SqlException passes its Number and Message through, and the methods with a general catch report
' "111". The methods share no state beyond these request and response fields, so the request field
' must be filled before each call.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Web

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

#Region "Local Variables"
#End Region

    ''' <summary>
    ''' to set pcn to any stage
    ''' </summary>
    Public Sub SetPCNToALternateStage()
        ' Moves a ticket to a caller-chosen stage using _SetPCNToAlternateStageRequestInfo. The
        ' array has slots 0 to 24, and slots 0 to 23 are filled below; the parameter names, not
        ' the slot order, are what the procedure binds by.
        Dim arrParams(24) As SqlParameter
        arrParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arrParams(0).Value = _SetPCNToAlternateStageRequestInfo.intAttendantId
        arrParams(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        arrParams(1).Value = _SetPCNToAlternateStageRequestInfo.intTicketID

        arrParams(2) = New SqlParameter("@intStageId", SqlDbType.Int)
        arrParams(2).Value = _SetPCNToAlternateStageRequestInfo.intStageID

        arrParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arrParams(3).Value = _SetPCNToAlternateStageRequestInfo.dtEventDateTime

        arrParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        arrParams(4).Value = _SetPCNToAlternateStageRequestInfo.strNotes

        arrParams(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 means "no reason" and is sent as SQL NULL; for example, 0 becomes NULL
        ' and 7 is sent as 7. IIf evaluates both branches, which is harmless here because neither
        ' has side effects.
        arrParams(5).Value = IIf(_SetPCNToAlternateStageRequestInfo.intReasonID = 0, Convert.DBNull, _SetPCNToAlternateStageRequestInfo.intReasonID)

        arrParams(6) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        arrParams(6).Value = _SetPCNToAlternateStageRequestInfo.nvStatus

        arrParams(7) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        arrParams(7).Value = _SetPCNToAlternateStageRequestInfo.intEventTypeID

        arrParams(8) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        arrParams(8).Value = _SetPCNToAlternateStageRequestInfo.intEventDescID

        arrParams(9) = New SqlParameter("@intNextStageID", SqlDbType.Int)
        arrParams(9).Value = _SetPCNToAlternateStageRequestInfo.intNextStageID

        arrParams(10) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
        arrParams(10).Value = _SetPCNToAlternateStageRequestInfo.bitSaveStageID

        arrParams(11) = New SqlParameter("@dtNextStageDate", SqlDbType.DateTime)
        arrParams(11).Value = _SetPCNToAlternateStageRequestInfo.dtNextStageDate

        arrParams(12) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        arrParams(12).Value = _SetPCNToAlternateStageRequestInfo.nvOperation

        arrParams(13) = New SqlParameter("@intOperationID", SqlDbType.Int)
        arrParams(13).Value = _SetPCNToAlternateStageRequestInfo.intOperationId

        arrParams(14) = New SqlParameter("@nv_MessageID", SqlDbType.NVarChar, 100)
        arrParams(14).Value = _SetPCNToAlternateStageRequestInfo.nvMessageID

        arrParams(15) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
        ' The same nvLocaleID value is also sent as @nvLocaleID at slot 22, with a declared size
        ' of 20 here and 10 there, so the procedure receives the locale under both names.
        arrParams(15).Value = _SetPCNToAlternateStageRequestInfo.nvLocaleID

        arrParams(16) = New SqlParameter("@mon_BalanceOutstanding", SqlDbType.Money)
        arrParams(16).Value = _SetPCNToAlternateStageRequestInfo.monBalance

        arrParams(17) = New SqlParameter("@intContactID", SqlDbType.Int)
        arrParams(17).Value = _SetPCNToAlternateStageRequestInfo.intContactID

        arrParams(18) = New SqlParameter("@monAdditionalCharge", SqlDbType.Money)
        arrParams(18).Value = _SetPCNToAlternateStageRequestInfo.monAmount

        arrParams(19) = New SqlParameter("@bitClearAdjustCharge", SqlDbType.Bit)
        arrParams(19).Value = _SetPCNToAlternateStageRequestInfo.bitClearAdjustCharge

        arrParams(20) = New SqlParameter("@nvCode12Charge", SqlDbType.Money)
        ' Despite its nv prefix, this value is compared numerically and sent as Money. A charge of
        ' 0 is sent as NULL rather than 0.00, so the procedure cannot tell "no charge" apart from
        ' "not supplied".
        arrParams(20).Value = IIf(_SetPCNToAlternateStageRequestInfo.nvCode12Charge = 0, Convert.DBNull, _SetPCNToAlternateStageRequestInfo.nvCode12Charge)

        arrParams(21) = New SqlParameter("@bitCloseOnZeroBalance", SqlDbType.Bit)
        arrParams(21).Value = _SetPCNToAlternateStageRequestInfo.bitCloseOnZeroBalance

        arrParams(22) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arrParams(22).Value = _SetPCNToAlternateStageRequestInfo.nvLocaleID

        arrParams(23) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 100)
        arrParams(23).Value = _SetPCNToAlternateStageRequestInfo.nvDesc

        ' Only SqlException is caught in this method. Any other exception, including a failed cast
        ' of the scalar to String, propagates to the caller and leaves the response info
        ' unchanged.
        Try
            ' The first value returned by the procedure becomes the success message; ErrorCode
            ' "000" marks success for the caller.
            Dim strResult As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_SetPCNToAlternateStage]", arrParams), String)
            SetPCNToAlternateStageResponseInfo.ErrorCode = "000"
            SetPCNToAlternateStageResponseInfo.ErrorMessage = strResult
        Catch ex As SqlException
            ' The procedure signals business-rule failures by raising an error whose whole message
            ' text is the code, so matching on ex.Message routes "001" and "002" to fixed message
            ' keys.
            Select Case ex.Message
                Case "001"
                    _SetPCNToAlternateStageResponseInfo.ErrorCode = "001"
                    _SetPCNToAlternateStageResponseInfo.ErrorMessage = "WSFinishStateMovedState"
                Case "002"
                    _SetPCNToAlternateStageResponseInfo.ErrorCode = "002"
                    _SetPCNToAlternateStageResponseInfo.ErrorMessage = "WSSetPCNTOAltStage"
                ' Unrecognised database errors keep the server's error number as the code, so
                ' callers can tell them apart from the three-character business codes.
                Case Else
                    _SetPCNToAlternateStageResponseInfo.ErrorCode = ex.Number
                    _SetPCNToAlternateStageResponseInfo.ErrorMessage = ex.Message

            End Select
        Finally
            ' This only clears the local reference; the parameters were already consumed by the
            ' call.
            arrParams = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Sends one contact or address record for a ticket to one of two procedures, depending on the
    ''' source type. The outcome is reported through _AddContactResponseInfo, not through the return
    ''' value.
    ''' </summary>
    Public Function AddContact() As Boolean
        Dim arrParams(27) As SqlParameter

        arrParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arrParams(0).Value = _AddContactRequestInfo.intAttendantID

        arrParams(1) = New SqlParameter("@intTicketId", SqlDbType.Int)
        arrParams(1).Value = _AddContactRequestInfo.intTicketID

        arrParams(2) = New SqlParameter("@intContactCategoryID", SqlDbType.Int)

        ' A category of 0 is treated as "none" and stored as NULL instead of as category 0.
        If _AddContactRequestInfo.intContactCategoryID = 0 Then
            arrParams(2).Value = DBNull.Value
        Else
            arrParams(2).Value = _AddContactRequestInfo.intContactCategoryID
        End If

        arrParams(3) = New SqlParameter("@nvSalutation", SqlDbType.NVarChar, 10)
        arrParams(3).Value = _AddContactRequestInfo.nvSalutation

        arrParams(4) = New SqlParameter("@nvFirstName", SqlDbType.NVarChar, 100)
        arrParams(4).Value = _AddContactRequestInfo.nvFirstName

        arrParams(5) = New SqlParameter("@nvSurName", SqlDbType.NVarChar, 100)
        arrParams(5).Value = _AddContactRequestInfo.nvSurName

        arrParams(6) = New SqlParameter("@nvAddressLine1", SqlDbType.NVarChar, 100)
        arrParams(6).Value = _AddContactRequestInfo.nvAddressLine1

        arrParams(7) = New SqlParameter("@nvAddressLine2", SqlDbType.NVarChar, 100)
        arrParams(7).Value = _AddContactRequestInfo.nvAddressLine2

        arrParams(8) = New SqlParameter("@nvAddressLine3", SqlDbType.NVarChar, 100)
        arrParams(8).Value = _AddContactRequestInfo.nvAddressLine3

        arrParams(9) = New SqlParameter("@nvAddressLine4", SqlDbType.NVarChar, 100)
        arrParams(9).Value = _AddContactRequestInfo.nvAddressLine4

        arrParams(10) = New SqlParameter("@nvAddressLine5", SqlDbType.NVarChar, 100)
        arrParams(10).Value = _AddContactRequestInfo.nvAddressLine5

        arrParams(11) = New SqlParameter("@nvPostCode", SqlDbType.NVarChar, 100)
        arrParams(11).Value = _AddContactRequestInfo.nvPostCode

        arrParams(12) = New SqlParameter("@nvCountry", SqlDbType.NVarChar, 100)
        arrParams(12).Value = _AddContactRequestInfo.nvCountry

        arrParams(13) = New SqlParameter("@nvEmail", SqlDbType.NVarChar, 100)
        arrParams(13).Value = _AddContactRequestInfo.nvEmail

        arrParams(14) = New SqlParameter("@nvPhoneNo", SqlDbType.NVarChar, 50)
        arrParams(14).Value = _AddContactRequestInfo.nvPhoneNo

        arrParams(15) = New SqlParameter("@nvmobileNo", SqlDbType.NVarChar, 50)
        arrParams(15).Value = _AddContactRequestInfo.nvMobileNo

        arrParams(16) = New SqlParameter("@nvComment", SqlDbType.NVarChar, 100)
        arrParams(16).Value = _AddContactRequestInfo.nvComment

        arrParams(17) = New SqlParameter("@strNotes", SqlDbType.NText)
        arrParams(17).Value = _AddContactRequestInfo.ntxtNotes

        arrParams(18) = New SqlParameter("@nv_BusinessName", SqlDbType.NVarChar, 100)
        arrParams(18).Value = _AddContactRequestInfo.nv_BusinessName

        arrParams(19) = New SqlParameter("@nv_HouseNumberName", SqlDbType.NVarChar, 100)
        arrParams(19).Value = _AddContactRequestInfo.nv_HouseNumberName

        arrParams(20) = New SqlParameter("@nv_StreetName", SqlDbType.NVarChar, 100)
        arrParams(20).Value = _AddContactRequestInfo.nv_StreetName

        arrParams(21) = New SqlParameter("@nv_FlatNumberName", SqlDbType.NVarChar, 100)
        arrParams(21).Value = _AddContactRequestInfo.nv_FlatNumberName

        arrParams(22) = New SqlParameter("@nv_FlatAptType", SqlDbType.NVarChar, 100)
        arrParams(22).Value = _AddContactRequestInfo.nv_FlatAptType

        arrParams(23) = New SqlParameter("@int_SourceType", SqlDbType.Int)
        arrParams(23).Value = _AddContactRequestInfo.int_SourceType

        arrParams(24) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arrParams(24).Value = _AddContactRequestInfo.nvLocaleID

        ' The contact ID is passed under the name @intContactIdUpdate, so the same request field
        ' also identifies an existing contact to the procedure.
        arrParams(25) = New SqlParameter("@intContactIdUpdate", SqlDbType.Int)
        arrParams(25).Value = _AddContactRequestInfo.intContactId

        arrParams(26) = New SqlParameter("@intOrganizationId", SqlDbType.Int)
        arrParams(26).Value = _AddContactRequestInfo.intOrganizationId

        arrParams(27) = New SqlParameter("@nvLanguage", SqlDbType.NVarChar, 100)
        arrParams(27).Value = _AddContactRequestInfo.nv_Language

        Try
            Dim strResult As String

            ' Source type 14 routes to the scratch-card procedure, and every other value goes to
            ' the general address procedure. Both receive the identical 28-parameter array, so a
            ' new parameter added above is sent to whichever procedure is chosen.
            If _AddContactRequestInfo.int_SourceType = 14 Then

                strResult = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddAddressforScratchCard]", arrParams), String)
            Else

                strResult = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddAddress]", arrParams), String)
            End If
            ' The scalar returned by whichever procedure ran is passed back unchanged as the
            ' message.
            _AddContactResponseInfo.ErrorCode = "000"
            _AddContactResponseInfo.ErrorMessage = strResult


        Catch ex As SqlException
            ' Codes "001" and "002" raised by either procedure map to the PCNCancelled and
            ' OperationNotpermitted keys; all other SQL errors keep their number and text.
            Select Case ex.Message
                Case "001"
                    _AddContactResponseInfo.ErrorCode = "001"
                    _AddContactResponseInfo.ErrorMessage = "PCNCancelled"

                Case "002"
                    _AddContactResponseInfo.ErrorCode = "002"
                    _AddContactResponseInfo.ErrorMessage = "OperationNotpermitted"

                Case Else
                    _AddContactResponseInfo.ErrorCode = ex.Number
                    _AddContactResponseInfo.ErrorMessage = ex.Message

            End Select
        Catch ex As Exception
            ' "111" marks a failure outside SQL Server, such as a failed cast of the result, and
            ' keeps the exception text.
            _AddContactResponseInfo.ErrorCode = "111"
            _AddContactResponseInfo.ErrorMessage = ex.Message
        Finally
            arrParams = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Saves an organisation's automated-printing settings by passing the updated XML to the
    ''' printer configuration procedure. Results appear only in
    ''' _AutomatedPrinterConfigurationResponseInfo.
    ''' </summary>
    Public Function AutomatedPrinterConfiguration() As Boolean
        Dim arrParams(3) As SqlParameter

        arrParams(0) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
        arrParams(0).Value = _AutomatedPrinterConfigurationRequestInfo.intOrganisationID

        ' The XML is sent as an NText string rather than as an XML-typed parameter, so any parsing
        ' or validation happens inside the procedure.
        arrParams(1) = New SqlParameter("@xml_AutomatedPrintingParam", SqlDbType.NText)
        arrParams(1).Value = _AutomatedPrinterConfigurationRequestInfo.strUpdatedXML

        arrParams(2) = New SqlParameter("@nv_OperationName", SqlDbType.NVarChar, 100)
        arrParams(2).Value = _AutomatedPrinterConfigurationRequestInfo.OperationName

        arrParams(3) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arrParams(3).Value = _AutomatedPrinterConfigurationRequestInfo.nvLocaleID

        Try
            ' A successful call stores "000" and the procedure's scalar result as the message.
            Dim strResult As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AutomatedPrinterConfiguration]", arrParams), String)
            _AutomatedPrinterConfigurationResponseInfo.ErrorCode = "000"
            _AutomatedPrinterConfigurationResponseInfo.ErrorMessage = strResult

        Catch ex As SqlException

            ' This method has no business-code mapping: every SQL error, including any short code
            ' the procedure raises, is passed through as its number and message.
            _AutomatedPrinterConfigurationResponseInfo.ErrorCode = ex.Number
            _AutomatedPrinterConfigurationResponseInfo.ErrorMessage = ex.Message

        Catch ex As Exception
            _AutomatedPrinterConfigurationResponseInfo.ErrorCode = "111"
            _AutomatedPrinterConfigurationResponseInfo.ErrorMessage = ex.Message
        Finally
            arrParams = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Records print-job monitor details for a printer. It calls the same procedure as
    ''' AutomatedPrinterConfiguration but with a different parameter set, so the procedure must act
    ''' on whichever parameters and operation name it receives.
    ''' </summary>
    Public Function PrintJobMonitor() As Boolean
        Dim arrParams(4) As SqlParameter

        ' Several monitor IDs travel as a single string of at most 100 characters, so their format
        ' must match what the procedure splits or parses.
        arrParams(0) = New SqlParameter("@nv_PrintMonitorIDs", SqlDbType.NVarChar, 100)
        arrParams(0).Value = _PrintJobMonitorRequestInfo.nvPrintJobMonitorIDs

        arrParams(1) = New SqlParameter("@nv_PrinterName", SqlDbType.NVarChar, 100)
        arrParams(1).Value = _PrintJobMonitorRequestInfo.nvPrinterName

        arrParams(2) = New SqlParameter("@nv_OperationName", SqlDbType.NVarChar, 100)
        arrParams(2).Value = _PrintJobMonitorRequestInfo.OperationName

        arrParams(3) = New SqlParameter("@int_OrganisationID", SqlDbType.Int)
        arrParams(3).Value = _PrintJobMonitorRequestInfo.intOrganisationID

        arrParams(4) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arrParams(4).Value = _PrintJobMonitorRequestInfo.nvLocaleID

        Try
            ' The procedure name here is the printer configuration one, shared with the method
            ' above; its operation name parameter is set from the request just as it is there.
            Dim strResult As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AutomatedPrinterConfiguration]", arrParams), String)
            _PrintJobMonitorResponseInfo.ErrorCode = "000"
            _PrintJobMonitorResponseInfo.ErrorMessage = strResult

        Catch ex As SqlException

            ' As in AutomatedPrinterConfiguration, SQL errors are not mapped to keys; they keep
            ' their number and message.
            _PrintJobMonitorResponseInfo.ErrorCode = ex.Number
            _PrintJobMonitorResponseInfo.ErrorMessage = ex.Message

        Catch ex As Exception
            _PrintJobMonitorResponseInfo.ErrorCode = "111"
            _PrintJobMonitorResponseInfo.ErrorMessage = ex.Message
        Finally
            arrParams = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Records the disposal of a ticket's vehicle at a given stage, with an optional reason and a
    ''' recalculated charge. The array has slots 0 to 8, and slots 0 to 7 are filled.
    ''' </summary>
    Public Sub DisposeOfVehicle()

        Dim arrParams(8) As SqlParameter

        arrParams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        arrParams(0).Value = Me.DisposeOfVehicleRequestInfo.intTicketID

        arrParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arrParams(1).Value = Me.DisposeOfVehicleRequestInfo.intAttendantId

        arrParams(2) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arrParams(2).Value = Me.DisposeOfVehicleRequestInfo.dtEventDateTime

        arrParams(3) = New SqlParameter("@intStageId", SqlDbType.Int)
        arrParams(3).Value = Me.DisposeOfVehicleRequestInfo.intStageID

        arrParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        arrParams(4).Value = Me.DisposeOfVehicleRequestInfo.ntxtNotes

        arrParams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason of 0 is sent as NULL; any other value is passed as the reason ID.
        arrParams(5).Value = IIf(Me.DisposeOfVehicleRequestInfo.intReasonID = 0, DBNull.Value, Me.DisposeOfVehicleRequestInfo.intReasonID)

        arrParams(6) = New SqlParameter("@monRecalculateCharge", SqlDbType.Money)
        ' The recalculated charge is sent as Money as-is, so 0 is a real zero charge here, unlike
        ' the zero-to-NULL mapping used for reasons.
        arrParams(6).Value = Me.DisposeOfVehicleRequestInfo.dcRecalculateCharge

        arrParams(7) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arrParams(7).Value = Me.DisposeOfVehicleRequestInfo.nvLocaleID

        Try
            Dim strResult As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, _
                                                    "[dbo].[GTKT_SP_DisposeOfVehicle]", arrParams), String)
            Me.DisposeOfVehicleResponseInfo.ErrorCode = "000"
            Me.DisposeOfVehicleResponseInfo.ErrorMessage = strResult
        Catch ex As SqlException
            ' The procedure's raised codes map to message keys; "001" and "003" both become
            ' ActionNotPermitted, so the ErrorCode is the only way a caller can tell them apart.
            Select Case ex.Message

                Case "001"
                    Me.DisposeOfVehicleResponseInfo.ErrorCode = "001"
                    Me.DisposeOfVehicleResponseInfo.ErrorMessage = "ActionNotPermitted"

                Case "002"
                    Me.DisposeOfVehicleResponseInfo.ErrorCode = "002"
                    ' "002" means the procedure refused because the vehicle is marked cancelled.
                    Me.DisposeOfVehicleResponseInfo.ErrorMessage = "VehicleMarkedCancelled"

                Case "003"
                    Me.DisposeOfVehicleResponseInfo.ErrorCode = "003"
                    Me.DisposeOfVehicleResponseInfo.ErrorMessage = "ActionNotPermitted"

                Case Else
                    Me.DisposeOfVehicleResponseInfo.ErrorCode = ex.Number
                    Me.DisposeOfVehicleResponseInfo.ErrorMessage = ex.Message

            End Select
        Catch ex As Exception
            ' Non-SQL failures, such as a failed cast of the scalar to String, are reported as
            ' "111" with the exception text.
            Me.DisposeOfVehicleResponseInfo.ErrorCode = "111"
            Me.DisposeOfVehicleResponseInfo.ErrorMessage = ex.Message
        Finally
            arrParams = Nothing
        End Try
    End Sub
#Region " Vehicle moved to alternate location "

    ''' <summary>
    ''' Records that a ticket's vehicle was moved, together with the pound and enforcement vehicle
    ''' assigned, any additional charge, and a first-time flag. The array has slots 0 to 11, and
    ''' slots 0 to 10 are filled.
    ''' </summary>
    Public Sub VehicleMovedToAnotherLocation()
        Dim arrParams(11) As SqlParameter
        arrParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arrParams(0).Value = _VehicleMovedToAnotherLocationRequestInfo.intAttendantID

        arrParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        arrParams(1).Value = _VehicleMovedToAnotherLocationRequestInfo.intTicketID

        arrParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        arrParams(2).Value = _VehicleMovedToAnotherLocationRequestInfo.intStageID

        arrParams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arrParams(3).Value = _VehicleMovedToAnotherLocationRequestInfo.dtEventDateTime

        arrParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        arrParams(4).Value = _VehicleMovedToAnotherLocationRequestInfo.strNotes

        arrParams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 becomes NULL; for example, 0 is sent as NULL and 3 is sent as 3.
        arrParams(5).Value = IIf(_VehicleMovedToAnotherLocationRequestInfo.intReasonID = 0, Convert.DBNull, _VehicleMovedToAnotherLocationRequestInfo.intReasonID)

        arrParams(6) = New SqlParameter("@monAdditionalCharge", SqlDbType.Money)
        ' The additional charge is sent unchanged, so 0 reaches the procedure as a zero amount
        ' rather than as NULL.
        arrParams(6).Value = _VehicleMovedToAnotherLocationRequestInfo.monAdditionalCharge

        arrParams(7) = New SqlParameter("@intAssignedPound", SqlDbType.Int)
        arrParams(7).Value = _VehicleMovedToAnotherLocationRequestInfo.intAssignedPound

        arrParams(8) = New SqlParameter("@intAssignedEnforcementVehicle", SqlDbType.Int)
        arrParams(8).Value = _VehicleMovedToAnotherLocationRequestInfo.intAssignedEnforcementVehicle

        ' The first-time flag is passed straight through as a Bit; any different handling of a
        ' first move versus a later one happens inside the procedure.
        arrParams(9) = New SqlParameter("@bitFirstTime", SqlDbType.Bit)
        arrParams(9).Value = _VehicleMovedToAnotherLocationRequestInfo.bitFirstTime

        arrParams(10) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        ' The locale is read through the Me.VehicleMovedToAnotherLocationRequestInfo member rather
        ' than the underscore field used for the other parameters of this method.
        arrParams(10).Value = Me.VehicleMovedToAnotherLocationRequestInfo.nvLocaleID

        Try
            Dim strResult As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, _
                                                    "[dbo].[GTKT_SP_VehicleMovedToAnotherLocation]", arrParams), String)
            _VehicleMovedToAnotherLocationResponseInfo.ErrorCode = "000"
            _VehicleMovedToAnotherLocationResponseInfo.ErrorMessage = strResult

        Catch ex As SqlException
            ' Only "001" is translated here, to the ConfigBulkWSError1 key; every other SQL error
            ' passes its number and text through.
            Select Case ex.Message
                Case "001"
                    _VehicleMovedToAnotherLocationResponseInfo.ErrorCode = "001"
                    _VehicleMovedToAnotherLocationResponseInfo.ErrorMessage = "ConfigBulkWSError1"
                Case Else
                    _VehicleMovedToAnotherLocationResponseInfo.ErrorCode = ex.Number
                    _VehicleMovedToAnotherLocationResponseInfo.ErrorMessage = ex.Message

            End Select
        Catch ex As Exception
            ' Errors outside SQL Server are reported as "111" with the exception message, matching
            ' the other methods that have a general catch.
            _VehicleMovedToAnotherLocationResponseInfo.ErrorCode = "111"
            _VehicleMovedToAnotherLocationResponseInfo.ErrorMessage = ex.Message
        Finally
            arrParams = Nothing
        End Try
    End Sub

#End Region

End Class  'BO_Ticket

End Namespace
