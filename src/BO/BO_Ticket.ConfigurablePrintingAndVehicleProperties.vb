' Extends the partial ticket business class with paired request and response properties for a set
' of ticket, printer and vehicle operations, read-only merchant configuration values, and one
' routine that runs a forced-logout removal in the database. Callers assign a request object, run
' the matching operation, then read the response object; the properties here only store and return
' their backing fields with no checks. RemovalForceLogOut reads every input from the removal
' request object, calls a stored procedure through SqlHelper, and reports the outcome only through
' the response object's ErrorCode and ErrorMessage, never by throwing for SQL errors.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

#Region "EvidencePack"

    ''' <summary>
    ''' Input for the evidence pack operation; the setter stores the given object as is and the
    ''' getter returns that same stored value.
    ''' </summary>
    Public Property EvidencePackRequestInfo() As EvidencePackRequestInfo
        Get
            Return _EvidencePackRequestInfo
        End Get
        Set(ByVal Value As EvidencePackRequestInfo)
            _EvidencePackRequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Result of the evidence pack operation, read by the caller once the operation has filled it.
    ''' </summary>
    Public Property EvidencePackResponseInfo() As EvidencePackResponseInfo
        Get
            Return _EvidencePackResponseInfo
        End Get
        Set(ByVal Value As EvidencePackResponseInfo)
            _EvidencePackResponseInfo = Value
        End Set
    End Property
#End Region

#Region "ConfigurableAssign"

    ''' <summary>
    ''' Input for configurable assignment, paired with the response property below in the same
    ''' request-then-response pattern.
    ''' </summary>
    Public Property ConfigurableAssignRequestInfo() As ConfigurableAssignRequestInfo
        Get
            Return _ConfigurableAssignRequestInfo
        End Get
        Set(ByVal Value As ConfigurableAssignRequestInfo)
            _ConfigurableAssignRequestInfo = Value
        End Set
    End Property

    Public Property ConfigurableAssignResponseInfo() As ConfigurableAssignResponseInfo
        Get
            Return _ConfigurableAssignResponseInfo
        End Get
        Set(ByVal Value As ConfigurableAssignResponseInfo)
            _ConfigurableAssignResponseInfo = Value
        End Set
    End Property
#End Region

#Region "SetPCNToAlternateStage"

    ''' <summary>
    ''' Input for moving a PCN to an alternate stage; its response counterpart follows.
    ''' </summary>
    Public Property SetPCNToAlternateStageRequestInfo() As SetPCNToAlternateStageRequestInfo
        Get
            Return _SetPCNToAlternateStageRequestInfo
        End Get
        Set(ByVal Value As SetPCNToAlternateStageRequestInfo)
            _SetPCNToAlternateStageRequestInfo = Value
        End Set
    End Property

    Public Property SetPCNToAlternateStageResponseInfo() As SetPCNToAlternateStageResponseInfo
        Get
            Return _SetPCNToAlternateStageResponseInfo
        End Get
        Set(ByVal Value As SetPCNToAlternateStageResponseInfo)
            _SetPCNToAlternateStageResponseInfo = Value
        End Set
    End Property
#End Region

#Region "AddFixedAdjustChargeTicketRequestInfo"

    ''' <summary>
    ''' Input for adding a fixed adjustment charge to a ticket.
    ''' </summary>
    Public Property AddFixedAdjustChargeTicketRequestInfo() As AddFixedAdjustChargeTicketRequestInfo
        Get
            Return _AddFixedAdjustChargeTicketRequestInfo
        End Get
        Set(ByVal Value As AddFixedAdjustChargeTicketRequestInfo)
            _AddFixedAdjustChargeTicketRequestInfo = Value
        End Set
    End Property

    Public Property AddFixedAdjustChargeTicketResponseInfo() As AddFixedAdjustChargeTicketResponseInfo
        Get
            Return _AddFixedAdjustChargeTicketResponseInfo
        End Get
        Set(ByVal Value As AddFixedAdjustChargeTicketResponseInfo)
            _AddFixedAdjustChargeTicketResponseInfo = Value
        End Set
    End Property
#End Region

#Region "GET Configuration"
    ''' <summary>
    ''' Read-only, so only code inside the class can change the merchant ID that callers see here.
    ''' </summary>
    Public ReadOnly Property MerchantID() As String
        Get
            Return _nvMerchantID
        End Get
    End Property
    Public ReadOnly Property AccountLogon() As String
        Get
            Return _nvAccountLogon
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored shared secret unchanged; like the other two values in this region there
    ''' is no setter.
    ''' </summary>
    Public ReadOnly Property SharedSecret() As String
        Get
            Return _nvSharedSecret
        End Get
    End Property
#End Region

#Region "Printer Check Information"

    ''' <summary>
    ''' Input and output pair for automated printer configuration checks.
    ''' </summary>
    Public Property AutomatedPrinterConfigurationRequestInfo() As AutomatedPrinterConfigurationRequestInfo
        Get
            Return _AutomatedPrinterConfigurationRequestInfo
        End Get
        Set(ByVal Value As AutomatedPrinterConfigurationRequestInfo)
            _AutomatedPrinterConfigurationRequestInfo = Value
        End Set
    End Property
    Public Property AutomatedPrinterConfigurationResponseInfo() As AutomatedPrinterConfigurationResponseInfo
        Get
            Return _AutomatedPrinterConfigurationResponseInfo
        End Get
        Set(ByVal Value As AutomatedPrinterConfigurationResponseInfo)
            _AutomatedPrinterConfigurationResponseInfo = Value
        End Set
    End Property
#End Region
#Region "Printer Job Information"

    ''' <summary>
    ''' Input and output pair for monitoring print jobs.
    ''' </summary>
    Public Property PrintJobMonitorRequestInfo() As PrintJobMonitorRequestInfo
        Get
            Return _PrintJobMonitorRequestInfo
        End Get
        Set(ByVal Value As PrintJobMonitorRequestInfo)
            _PrintJobMonitorRequestInfo = Value
        End Set
    End Property
    Public Property PrintJobMonitorResponseInfo() As PrintJobMonitorResponseInfo
        Get
            Return _PrintJobMonitorResponseInfo
        End Get
        Set(ByVal Value As PrintJobMonitorResponseInfo)
            _PrintJobMonitorResponseInfo = Value
        End Set
    End Property
#End Region

#Region "DisposeOfVehicle"

    ''' <summary>
    ''' Input for disposing of a vehicle; the response property holds the result.
    ''' </summary>
    Public Property DisposeOfVehicleRequestInfo() As DisposeOfVehicleRequestInfo
        Get
            Return _DisposeOfVehicleRequestInfo
        End Get
        Set(ByVal Value As DisposeOfVehicleRequestInfo)
            _DisposeOfVehicleRequestInfo = Value
        End Set
    End Property

    Public Property DisposeOfVehicleResponseInfo() As DisposeOfVehicleResponseInfo
        Get
            Return _DisposeOfVehicleResponseInfo
        End Get
        Set(ByVal Value As DisposeOfVehicleResponseInfo)
            _DisposeOfVehicleResponseInfo = Value
        End Set
    End Property
#End Region


#Region "VehicleMovedToAnotherLocation"

    ''' <summary>
    ''' Input for recording that a vehicle moved to another location.
    ''' </summary>
    Public Property VehicleMovedToAnotherLocationRequestInfo() As VehicleMovedToAnotherLocationRequestInfo
        Get
            Return _VehicleMovedToAnotherLocationRequestInfo
        End Get
        Set(ByVal Value As VehicleMovedToAnotherLocationRequestInfo)
            _VehicleMovedToAnotherLocationRequestInfo = Value
        End Set
    End Property

    Public Property VehicleMovedToAnotherLocationResponseInfo() As VehicleMovedToAnotherLocationResponseInfo
        Get
            Return _VehicleMovedToAnotherLocationResponseInfo
        End Get
        Set(ByVal Value As VehicleMovedToAnotherLocationResponseInfo)
            _VehicleMovedToAnotherLocationResponseInfo = Value
        End Set
    End Property
#End Region

#Region "configurable"

    ''' <summary>
    ''' Typed as configurableActionRequestInfo, so it carries the generic configurable action input
    ''' rather than the ConfigurableAssign type above.
    ''' </summary>
    Public Property configurableRequestInfo() As configurableActionRequestInfo
        Get
            Return _configurableRequestInfo
        End Get
        Set(ByVal Value As configurableActionRequestInfo)
            _configurableRequestInfo = Value
        End Set
    End Property

    Public Property configurableResponseInfo() As configurableActionResponseInfo
        Get
            Return _configurableResponseInfo
        End Get
        Set(ByVal Value As configurableActionResponseInfo)
            _configurableResponseInfo = Value
        End Set
    End Property
#End Region


#Region "validateTicket"

    ''' <summary>
    ''' Holds a ValidateTicketRequest directly, not an Info-suffixed type like the other regions.
    ''' </summary>
    Public Property ValidateTicketRequestInfo() As ValidateTicketRequest
        Get
            Return _validateTicketRequestInfo
        End Get
        Set(ByVal Value As ValidateTicketRequest)
            _validateTicketRequestInfo = Value
        End Set
    End Property

    Public Property ValidateTicketResponseInfo() As ValidateTicketResponse
        Get
            Return _validateTicketResponseInfo
        End Get
        Set(ByVal Value As ValidateTicketResponse)
            _validateTicketResponseInfo = Value
        End Set
    End Property

#End Region


#Region "SP_RemovalForceLogOut"

    ''' <summary>
    ''' Sends the removal forced-logout event to the database and translates the result: success
    ''' sets code "000" with the procedure's scalar as the message, and SQL errors become codes on
    ''' the same response object.
    ''' </summary>
    Public Sub RemovalForceLogOut()
        ' A VB bound of 13 makes 14 slots, indexes 0 to 13, each filled below; adding a parameter
        ' means raising this bound too.
        Dim prams(13) As SqlParameter
        prams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        prams(0).Value = _removalForceLogOutRequestInfo.intAttendantId
        ' The ticket ID goes as BigInt while the other IDs are Int.
        prams(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        prams(1).Value = _removalForceLogOutRequestInfo.intTicketID
        prams(2) = New SqlParameter("@intStageId", SqlDbType.Int)
        prams(2).Value = _removalForceLogOutRequestInfo.intStageID
        prams(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        prams(3).Value = _removalForceLogOutRequestInfo.dtEventDateTime
        ' NText takes the notes with no length limit, unlike the sized NVarChar fields below.
        prams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        prams(4).Value = _removalForceLogOutRequestInfo.strNotes
        prams(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 means none and is sent as DBNull, so the procedure receives NULL; any
        ' other value, such as 7, is passed as is.
        prams(5).Value = IIf(_removalForceLogOutRequestInfo.intReasonID = 0, Convert.DBNull, _removalForceLogOutRequestInfo.intReasonID)
        prams(6) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        prams(6).Value = _removalForceLogOutRequestInfo.nvStatus
        prams(7) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
        prams(7).Value = _removalForceLogOutRequestInfo.nvDesc
        prams(8) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        prams(8).Value = _removalForceLogOutRequestInfo.intEventTypeID
        prams(9) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        prams(9).Value = _removalForceLogOutRequestInfo.intEventDescID
        prams(10) = New SqlParameter("@intOperationID", SqlDbType.Int)
        prams(10).Value = _removalForceLogOutRequestInfo.intOperationId
        prams(11) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
        prams(11).Value = _removalForceLogOutRequestInfo.nvLocaleID
        prams(12) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        prams(12).Value = _removalForceLogOutRequestInfo.nvOperation
        prams(13) = New SqlParameter("@intEnforceVehicleID", SqlDbType.Int)
        prams(13).Value = _removalForceLogOutRequestInfo.intEnforceVehicleID

        Try
            Dim strRev As String
            ' ExecuteScalar returns the first column of the first row, and that value becomes the
            ' success message text.
            strRev = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RemovalForceLogOut]", prams)
            ' "000" marks success; the error branches below use other codes.
            removalForceLogOutResponseInfo.ErrorCode = "000"
            removalForceLogOutResponseInfo.ErrorMessage = strRev


        Catch ex As SqlException
            Dim ErrorMessage As String
            Dim arrName() As String
            ' The procedure can raise messages in the form code|text, so "002|Ticket locked"
            ' splits into "002" and "Ticket locked".
            arrName = ex.Message.Split(New Char() {"|"c})
            ' Only the "002" prefix is taken from a split message; every other message is compared
            ' whole, so "001" matches below only when the message is exactly "001".
            If arrName(0) = "002" Then
                ErrorMessage = "002"
            Else
                ErrorMessage = ex.Message
            End If

            Select Case ErrorMessage
                Case "001"
                    removalForceLogOutResponseInfo.ErrorCode = "001"
                    removalForceLogOutResponseInfo.ErrorMessage = "ActionNotPermitted"
                Case "100"
                    removalForceLogOutResponseInfo.ErrorCode = "100"
                    removalForceLogOutResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"

                Case "002"
                    removalForceLogOutResponseInfo.ErrorCode = "002"
                    ' For "002" the text after the first pipe becomes the message shown to the
                    ' caller.
                    removalForceLogOutResponseInfo.ErrorMessage = arrName(1)

                ' Any other SQL error keeps SQL Server's error number as the code and its raw
                ' message.
                Case Else
                    removalForceLogOutResponseInfo.ErrorCode = ex.Number
                    removalForceLogOutResponseInfo.ErrorMessage = ex.Message

            End Select
        Finally
            ' Runs on success and failure alike; exceptions other than SqlException are not caught
            ' and reach the caller with the response left as it was.
            prams = Nothing
        End Try
    End Sub
#End Region

End Class

End Namespace
