' Business-object methods on the ticket class that call SQL Server stored procedures to look up
' PVT records and to record clamp-removal and pound stage events. GetPVTs and SearchPVT build
' parameters from a request object, read rows from a data reader and map them onto a response,
' turning any exception into a fixed ERROR response. ConfigurableClampRem, VehicleAcceptedAtPound
' and VehicleReleasedFromPound take no arguments. Each reads a request-info object held on this
' instance, runs its procedure through ExecuteScalar, and writes a code and message into a
' matching response-info object on the same instance. Callers must therefore fill the request info
' before the call and read the response info after it returns. The three event methods share one
' scheme: success is code "000" with the scalar result as the message, and error text raised by
' the procedure is translated into codes.
Imports System.Data
Imports System.Data.SqlClient
Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

    ''' <summary>
    ''' Searches PVTs by plate details and adds one PVT to PVTList for each row the procedure
    ''' returns. Every row also carries Code, Level and Message, and these overwrite the response
    ''' status each time, so the last row decides the status. With no rows the list gains nothing
    ''' and this method sets no status at all.
    ''' </summary>
    Public Function GetPVTs(ByVal objRequest As GetPVTsRequest) As GetPVTsResponse

        Dim params(6) As SqlParameter

        ' The registration goes as NVarChar(20), while country, category and type go as Int
        ' parameters, so the request must carry numeric IDs for them.
        params(0) = New SqlParameter("@nv_Reg", SqlDbType.NVarChar, 20)
        params(0).Value = objRequest.Reg

        params(1) = New SqlParameter("@intVehicleCountryID", SqlDbType.Int)
        params(1).Value = objRequest.CountryID

        params(2) = New SqlParameter("@intVehicleCategoryID", SqlDbType.Int)
        params(2).Value = objRequest.VehicleCategory

        params(3) = New SqlParameter("@intVehicleTypeID", SqlDbType.Int)
        params(3).Value = objRequest.Type

        ' IncludeClosed is passed as a bit flag; how it filters is decided inside the procedure.
        params(4) = New SqlParameter("@bitIncludeClosed", SqlDbType.Bit)
        params(4).Value = objRequest.IncludeClosed

        params(5) = New SqlParameter("@nvLocale", SqlDbType.NVarChar, 5)
        params(5).Value = objRequest.LocaleID

        Dim objReturn As New GetPVTsResponse

        Try
            ' The Using block closes the reader even when mapping a row throws; that exception
            ' then reaches the Catch below.
            Using dr As SqlClient.SqlDataReader = DAL.SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_SearchPVTs", params)
                While dr.Read
                    objReturn.ResponseCode = dr.Item("Code")
                    objReturn.ResponseLevel = dr.Item("Level")
                    objReturn.ResponseMessage = dr.Item("Message")

                    Dim objpvt As New PVT
                    objpvt.ticketNumber = dr.Item("PVTNumber")
                    objpvt.issuedDate = dr.Item("IssueDate")
                    objpvt.stage = dr.Item("Stage")
                    ' PlateSource, PlateCategory and PlateType may be DBNull and are assigned only
                    ' when present, so the PVT keeps its own defaults otherwise. PVTNumber,
                    ' IssueDate, Stage, PlateNumber, Location and Amount are assigned directly, so
                    ' a DBNull in any of them fails conversion and leads to the internal-error
                    ' response.
                    If dr.Item("PlateSource") IsNot DBNull.Value Then objpvt.vehicleCountry = dr.Item("PlateSource")
                    objpvt.reg = dr.Item("PlateNumber")
                    If dr.Item("PlateCategory") IsNot DBNull.Value Then objpvt.vehicleCategory = dr.Item("PlateCategory")
                    If dr.Item("PlateType") IsNot DBNull.Value Then objpvt.vehicleType = dr.Item("PlateType")
                    objpvt.location = dr.Item("Location")
                    objpvt.amount = dr.Item("Amount")
                    ' A DBNull CanBePaid is treated as not payable rather than left at whatever
                    ' the PVT holds by default.
                    If dr.Item("CanBePaid") IsNot DBNull.Value Then
                        objpvt.canBePaid = dr.Item("CanBePaid")
                    Else
                        objpvt.canBePaid = False
                    End If

                    objReturn.PVTList.Add(objpvt)

                End While
            End Using

        Catch ex As Exception
            'updating Response for Internal Error
            With objReturn
                ' Any exception (connection, procedure or column conversion) ends as code "120",
                ' level ERROR. PVTs added before the failure remain in PVTList, so callers should
                ' check the level before trusting the list.
                .ResponseCode = CStr(120)
                .ResponseLevel = "ERROR"
                .ResponseMessage = "Internal Error"
            End With
        Finally
            params = Nothing
        End Try

        Return objReturn
    End Function

    ''' <summary>
    ''' Looks up one PVT by ticket number and copies its columns straight onto the response instead
    ''' of into a list. If several rows come back, each overwrites the previous one and only the
    ''' last survives. With no rows, none of the response fields are set here.
    ''' </summary>
    Public Function SearchPVT(ByVal objRequest As SearchPVTRequest) As SearchPVTResponse

        Dim params(2) As SqlParameter

        params(0) = New SqlParameter("@nvTicketNumber", SqlDbType.NVarChar, 20)
        params(0).Value = objRequest.TicketNumber

        params(1) = New SqlParameter("@bitIncludeClosed", SqlDbType.Bit)
        params(1).Value = objRequest.IncludeClosed

        params(2) = New SqlParameter("@nvLocale", SqlDbType.NVarChar, 5)
        params(2).Value = objRequest.Locale

        Dim objReturn As New SearchPVTResponse

        Try
            ' Uses a separate procedure from GetPVTs, but the reader expects the same column names
            ' and applies the same null handling.
            Using dr As SqlClient.SqlDataReader = DAL.SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_SearchPVTws", params)
                While dr.Read
                    objReturn.ResponseCode = dr.Item("Code")
                    objReturn.ResponseLevel = dr.Item("Level")
                    objReturn.ResponseMessage = dr.Item("Message")

                    objReturn.ticketNumber = dr.Item("PVTNumber")
                    objReturn.issuedDate = dr.Item("IssueDate")
                    objReturn.stage = dr.Item("Stage")
                    ' The plate source, category and type are optional columns. A DBNull leaves
                    ' the response field untouched instead of failing the cast.
                    If dr.Item("PlateSource") IsNot DBNull.Value Then
                        objReturn.vehicleCountry = dr.Item("PlateSource")
                    End If

                    If dr.Item("PlateCategory") IsNot DBNull.Value Then
                        objReturn.vehicleCategory = dr.Item("PlateCategory")
                    End If

                    If dr.Item("PlateType") IsNot DBNull.Value Then
                        objReturn.vehicleType = dr.Item("PlateType")
                    End If

                    objReturn.reg = dr.Item("PlateNumber")
                    objReturn.location = dr.Item("Location")
                    objReturn.amount = dr.Item("Amount")
                    ' A missing CanBePaid value becomes False, the same as in GetPVTs.
                    If dr.Item("CanBePaid") IsNot DBNull.Value Then
                        objReturn.canBePaid = dr.Item("CanBePaid")
                    Else
                        objReturn.canBePaid = False
                    End If

                End While
            End Using

        Catch ex As Exception
            'updating Response for Internal Error
            With objReturn
                ' This is the same fixed internal-error status as GetPVTs. Fields mapped from a
                ' row before the failure stay set on the response.
                .ResponseCode = CStr(120)
                .ResponseLevel = "ERROR"
                .ResponseMessage = "Internal Error"
            End With
        Finally
            params = Nothing
        End Try

        Return objReturn
    End Function

    ''' <summary>
    ''' Records a clamp-removal stage event. Inputs come from _configurableClampRemRequestInfo and
    ''' the outcome goes into configurableClampRemResponseInfo, both held on this instance. The
    ''' request info must be filled first, and the response info is read after return. The method
    ''' itself returns nothing.
    ''' </summary>
    Public Sub ConfigurableClampRem()
        Dim params(20) As SqlParameter

        params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _configurableClampRemRequestInfo.intAttendantId

        params(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        params(1).Value = _configurableClampRemRequestInfo.intTicketID

        params(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' IIf evaluates both arms and then picks one. A zero assignee is sent as SQL NULL, so 0
        ' means no user. For example, intUserAssignedTo = 0 sends NULL and 57 sends 57.
        params(2).Value = IIf(_configurableClampRemRequestInfo.intUserAssignedTo = 0, DBNull.Value, _configurableClampRemRequestInfo.intUserAssignedTo)

        params(3) = New SqlParameter("@intStageId", SqlDbType.Int)
        params(3).Value = _configurableClampRemRequestInfo.intStageID

        params(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(4).Value = _configurableClampRemRequestInfo.dtEventDateTime

        ' Notes are sent as NText, so they are not bounded by a declared size the way the NVarChar
        ' parameters are.
        params(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(5).Value = _configurableClampRemRequestInfo.strNotes

        params(6) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' The same zero-to-NULL rule applies to the reason ID: 0 becomes Convert.DBNull and any
        ' other value is passed through.
        params(6).Value = IIf(_configurableClampRemRequestInfo.intReasonID = 0, Convert.DBNull, _configurableClampRemRequestInfo.intReasonID)

        params(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        params(7).Value = _configurableClampRemRequestInfo.nvStatus

        params(8) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
        params(8).Value = _configurableClampRemRequestInfo.nvDesc

        params(9) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        params(9).Value = _configurableClampRemRequestInfo.intEventTypeID

        params(10) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        params(10).Value = _configurableClampRemRequestInfo.intEventDescID

        params(11) = New SqlParameter("@intNextStageID", SqlDbType.Int)
        params(11).Value = _configurableClampRemRequestInfo.intNextStageID

        params(12) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
        params(12).Value = _configurableClampRemRequestInfo.bitSaveStageID

        params(13) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        params(13).Value = _configurableClampRemRequestInfo.bitPayment

        params(14) = New SqlParameter("@intOperationID", SqlDbType.Int)
        params(14).Value = _configurableClampRemRequestInfo.intOperationId

        params(15) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
        params(15).Value = _configurableClampRemRequestInfo.nvLocaleID

        params(16) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        params(16).Value = _configurableClampRemRequestInfo.nvOperation

        params(17) = New SqlParameter("@intNextClampRemStage", SqlDbType.Int)
        params(17).Value = _configurableClampRemRequestInfo.intNextClampRemStage

        params(18) = New SqlParameter("@nvEnforcementVehicleValue", SqlDbType.NVarChar, 100)
        params(18).Value = _configurableClampRemRequestInfo.nvEnforcementVehicleValue

        params(19) = New SqlParameter("@nvTextFieldValue", SqlDbType.NVarChar, 100)
        params(19).Value = _configurableClampRemRequestInfo.nvTextFieldValue

        params(20) = New SqlParameter("@nvPoundValue", SqlDbType.NVarChar, 100)
        params(20).Value = _configurableClampRemRequestInfo.nvPoundValue

        Try
            ' ExecuteScalar yields the procedure's first column of the first row. On success that
            ' text is stored as ErrorMessage alongside code "000", so the message slot doubles as
            ' the returned reference.
            Dim strReference As String = CStr(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ConfigurableClampRem]", params))
            configurableClampRemResponseInfo.ErrorCode = "000"
            configurableClampRemResponseInfo.ErrorMessage = strReference

        Catch ex As SqlException
            ' The procedure reports business failures through the SQL error message. Splitting on
            ' "|" separates a leading code from any detail text after it.
            Dim arr As String() = ex.Message.Split("|"c)

            ' Only "002" is matched by prefix; every other code must be the entire message. For
            ' example, "002|Bay locked" gives code 002 with message "Bay locked". "001" gives
            ' ActionNotPermitted. "001|x" matches no case and falls to Case Else.
            Dim strError As String = If(arr(0) = "002", "002", ex.Message)
            Select Case strError
                Case "001"
                    configurableClampRemResponseInfo.ErrorCode = "001"
                    configurableClampRemResponseInfo.ErrorMessage = "ActionNotPermitted"
                Case "100"
                    configurableClampRemResponseInfo.ErrorCode = "100"
                    configurableClampRemResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                Case "002"
                    configurableClampRemResponseInfo.ErrorCode = "002"
                    configurableClampRemResponseInfo.ErrorMessage = arr(1)
                Case Else
                    ' Other SQL errors expose SQL Server's error number as the code and the raw
                    ' message. Exceptions that are not SqlException are not caught here and reach
                    ' the caller.
                    configurableClampRemResponseInfo.ErrorCode = CStr(ex.Number)
                    configurableClampRemResponseInfo.ErrorMessage = ex.Message
            End Select

        Finally
            params = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Records a vehicle being accepted into a pound, using the same request/response pattern as
    ''' ConfigurableClampRem. The inputs come from _vehicleAcceptedAtPoundRequestInfo, add a pound
    ''' ID and bay number, and drop the assignee and the clamp value fields. Results land in
    ''' vehicleAcceptedAtPoundResponseInfo.
    ''' </summary>
    Public Sub VehicleAcceptedAtPound()
        Dim params(18) As SqlParameter

        params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _vehicleAcceptedAtPoundRequestInfo.intAttendantId

        params(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        params(1).Value = _vehicleAcceptedAtPoundRequestInfo.intTicketID

        params(2) = New SqlParameter("@intStageId", SqlDbType.Int)
        params(2).Value = _vehicleAcceptedAtPoundRequestInfo.intStageID

        params(3) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        params(3).Value = _vehicleAcceptedAtPoundRequestInfo.nvStatus

        params(4) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
        params(4).Value = _vehicleAcceptedAtPoundRequestInfo.nvDesc

        params(5) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        params(5).Value = _vehicleAcceptedAtPoundRequestInfo.intEventTypeID

        params(6) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        params(6).Value = _vehicleAcceptedAtPoundRequestInfo.intEventDescID

        params(7) = New SqlParameter("@intNextStageID", SqlDbType.Int)
        params(7).Value = _vehicleAcceptedAtPoundRequestInfo.intNextStageID

        params(8) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
        params(8).Value = _vehicleAcceptedAtPoundRequestInfo.bitSaveStageID

        params(9) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        params(9).Value = _vehicleAcceptedAtPoundRequestInfo.bitPayment

        params(10) = New SqlParameter("@intOperationID", SqlDbType.Int)
        params(10).Value = _vehicleAcceptedAtPoundRequestInfo.intOperationId

        params(11) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
        params(11).Value = _vehicleAcceptedAtPoundRequestInfo.nvLocaleID

        params(12) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        params(12).Value = _vehicleAcceptedAtPoundRequestInfo.nvOperation

        params(13) = New SqlParameter("@intNextClampRemStage", SqlDbType.Int)
        params(13).Value = _vehicleAcceptedAtPoundRequestInfo.intNextClampRemStage

        params(14) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(14).Value = _vehicleAcceptedAtPoundRequestInfo.dtEventDateTime

        params(15) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(15).Value = _vehicleAcceptedAtPoundRequestInfo.strNotes

        params(16) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL. Any other value is sent as given.
        params(16).Value = IIf(_vehicleAcceptedAtPoundRequestInfo.intReasonID = 0, Convert.DBNull, _vehicleAcceptedAtPoundRequestInfo.intReasonID)

        params(17) = New SqlParameter("@intPoundID", SqlDbType.Int)
        params(17).Value = _vehicleAcceptedAtPoundRequestInfo.intPoundID

        ' The bay number is free text up to 100 characters. Whether the bay is free is checked by
        ' the procedure, which reports it through the 111 code below.
        params(18) = New SqlParameter("@nvBayNumber", SqlDbType.NVarChar, 100)
        params(18).Value = _vehicleAcceptedAtPoundRequestInfo.nvBayNumber

        Try
            ' On success the scalar result becomes the message with code "000", as in the
            ' clamp-removal method.
            Dim strReference As String = CStr(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_VehicleAcceptedAtPound]", params))
            vehicleAcceptedAtPoundResponseInfo.ErrorCode = "000"
            vehicleAcceptedAtPoundResponseInfo.ErrorMessage = strReference

        Catch ex As SqlException
            ' This is the same message-splitting scheme as ConfigurableClampRem; only the leading
            ' segment is compared for the "002" prefix case.
            Dim arr As String() = ex.Message.Split("|"c)

            Dim strError As String = If(arr(0) = "002", "002", ex.Message)
            Select Case strError
                Case "001"
                    vehicleAcceptedAtPoundResponseInfo.ErrorCode = "001"
                    vehicleAcceptedAtPoundResponseInfo.ErrorMessage = "ActionNotPermitted"
                Case "100"
                    vehicleAcceptedAtPoundResponseInfo.ErrorCode = "100"
                    vehicleAcceptedAtPoundResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                Case "002"
                    vehicleAcceptedAtPoundResponseInfo.ErrorCode = "002"
                    vehicleAcceptedAtPoundResponseInfo.ErrorMessage = arr(1)
                ' "111" and "112" are exact-message codes specific to pound events. A message of
                ' "111" maps to PoundBayOccupied, and "112" maps to VehicleAlreadyInPound.
                Case "111"
                    vehicleAcceptedAtPoundResponseInfo.ErrorCode = "111"
                    vehicleAcceptedAtPoundResponseInfo.ErrorMessage = "PoundBayOccupied"
                Case "112"
                    vehicleAcceptedAtPoundResponseInfo.ErrorCode = "112"
                    vehicleAcceptedAtPoundResponseInfo.ErrorMessage = "VehicleAlreadyInPound"
                Case Else
                    ' Unrecognised SQL errors keep SQL Server's error number and full message, so
                    ' callers see codes outside the fixed set.
                    vehicleAcceptedAtPoundResponseInfo.ErrorCode = CStr(ex.Number)
                    vehicleAcceptedAtPoundResponseInfo.ErrorMessage = ex.Message
            End Select

        Finally
            params = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Records a vehicle being released from a pound, writing the outcome to
    ''' vehicleReleasedFromPoundResponseInfo. It fills the same parameters as VehicleAcceptedAtPound
    ''' except the pound ID and bay number.
    ''' </summary>
    Public Sub VehicleReleasedFromPound()
        Dim params(18) As SqlParameter

        params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(0).Value = _vehicleReleasedFromPoundRequestInfo.intAttendantId

        params(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
        params(1).Value = _vehicleReleasedFromPoundRequestInfo.intTicketID

        params(2) = New SqlParameter("@intStageId", SqlDbType.Int)
        params(2).Value = _vehicleReleasedFromPoundRequestInfo.intStageID

        params(3) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
        params(3).Value = _vehicleReleasedFromPoundRequestInfo.nvStatus

        params(4) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
        params(4).Value = _vehicleReleasedFromPoundRequestInfo.nvDesc

        params(5) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        params(5).Value = _vehicleReleasedFromPoundRequestInfo.intEventTypeID

        params(6) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        params(6).Value = _vehicleReleasedFromPoundRequestInfo.intEventDescID

        params(7) = New SqlParameter("@intNextStageID", SqlDbType.Int)
        params(7).Value = _vehicleReleasedFromPoundRequestInfo.intNextStageID

        params(8) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
        params(8).Value = _vehicleReleasedFromPoundRequestInfo.bitSaveStageID

        params(9) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        params(9).Value = _vehicleReleasedFromPoundRequestInfo.bitPayment

        params(10) = New SqlParameter("@intOperationID", SqlDbType.Int)
        params(10).Value = _vehicleReleasedFromPoundRequestInfo.intOperationId

        params(11) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
        params(11).Value = _vehicleReleasedFromPoundRequestInfo.nvLocaleID

        params(12) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        params(12).Value = _vehicleReleasedFromPoundRequestInfo.nvOperation

        params(13) = New SqlParameter("@intNextClampRemStage", SqlDbType.Int)
        params(13).Value = _vehicleReleasedFromPoundRequestInfo.intNextClampRemStage

        params(14) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(14).Value = _vehicleReleasedFromPoundRequestInfo.dtEventDateTime

        params(15) = New SqlParameter("@strNotes", SqlDbType.NText)
        params(15).Value = _vehicleReleasedFromPoundRequestInfo.strNotes

        params(16) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' As in the other event methods, a zero reason ID becomes SQL NULL.
        params(16).Value = IIf(_vehicleReleasedFromPoundRequestInfo.intReasonID = 0, Convert.DBNull, _vehicleReleasedFromPoundRequestInfo.intReasonID)

        Try
            ' Success sets code "000" with the procedure's scalar result as the message.
            Dim strReference As String = CStr(DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_VehicleReleasedFromPound]", params))
            vehicleReleasedFromPoundResponseInfo.ErrorCode = "000"
            vehicleReleasedFromPoundResponseInfo.ErrorMessage = strReference

        Catch ex As SqlException
            ' The error text is split on "|" so that a "002|detail" message can return its detail
            ' text.
            Dim arr As String() = ex.Message.Split("|"c)

            ' The translation table matches VehicleAcceptedAtPound's, including the 111 and 112
            ' pound codes. For example, "100" becomes WSPCNMovedToAnotherStage, while "100|x"
            ' falls through to the SQL error number.
            Dim strError As String = If(arr(0) = "002", "002", ex.Message)
            Select Case strError
                Case "001"
                    vehicleReleasedFromPoundResponseInfo.ErrorCode = "001"
                    vehicleReleasedFromPoundResponseInfo.ErrorMessage = "ActionNotPermitted"
                Case "100"
                    vehicleReleasedFromPoundResponseInfo.ErrorCode = "100"
                    vehicleReleasedFromPoundResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                Case "002"
                    vehicleReleasedFromPoundResponseInfo.ErrorCode = "002"
                    vehicleReleasedFromPoundResponseInfo.ErrorMessage = arr(1)
                Case "111"
                    vehicleReleasedFromPoundResponseInfo.ErrorCode = "111"
                    vehicleReleasedFromPoundResponseInfo.ErrorMessage = "PoundBayOccupied"
                Case "112"
                    vehicleReleasedFromPoundResponseInfo.ErrorCode = "112"
                    vehicleReleasedFromPoundResponseInfo.ErrorMessage = "VehicleAlreadyInPound"
                Case Else
                    ' Any unmatched SQL error is passed on with SQL Server's number and raw
                    ' message. Non-SQL exceptions propagate to the caller.
                    vehicleReleasedFromPoundResponseInfo.ErrorCode = CStr(ex.Number)
                    vehicleReleasedFromPoundResponseInfo.ErrorMessage = ex.Message
            End Select
        Finally
            params = Nothing
        End Try
    End Sub

End Class
End Namespace
