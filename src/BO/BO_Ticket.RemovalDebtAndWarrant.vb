' Records four ticket workflow events in the database: a vehicle removed and en route, the
' cancellation of that removal, a confirmed debt registration and a confirmed warrant request.
' Each public method reads its input from a request-info member of the BO_Ticket instance and
' turns it into stored-procedure parameters. It then runs one procedure through
' SqlHelper.ExecuteScalar with the shared BO_Common.strConnStr connection string. Exceptions
' raised while the procedure runs are caught, and the outcome is written into the matching
' response-info member instead of being returned. Callers must therefore fill the request object
' first, call the method, then read ErrorCode and ErrorMessage, where "000" means success and
' "111" marks a non-SQL failure.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Web.Security
Imports System.Web.Caching

Imports System.Configuration

Namespace BO
Partial Public Class BO_Ticket
    Implements IDisposable

#Region "Private Variable Declaration"


#End Region

#Region "BO Functions"

    ''' <summary>
    ''' Posts the removal event for the ticket held in _VehicleRemovedRequestInfo to
    ''' GTKT_SP_VehicleRemoved and fills _VehicleRemovedResponseInfo, so the request must be
    ''' populated before the call.
    ''' </summary>
    Public Sub VehicleRemovedAndEnroute()

        ' SqlClient binds stored-procedure parameters by name, so each name below must match the
        ' procedure's declared parameter exactly; the position in the array does not decide the
        ' binding.
        Dim p As SqlParameter() = New SqlParameter(9) {}

        p(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        p(0).Value = _VehicleRemovedRequestInfo.intAttendantID

        p(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        p(1).Value = _VehicleRemovedRequestInfo.intTicketID

        p(2) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        p(2).Value = _VehicleRemovedRequestInfo.dtEventDateTime

        p(3) = New SqlParameter("@strNotes", SqlDbType.NText)
        p(3).Value = _VehicleRemovedRequestInfo.strNotes

        p(4) = New SqlParameter("@monAdditionalCharge", SqlDbType.Money)
        ' The additional charge is passed unchanged, so a zero amount arrives as 0, not NULL,
        ' unlike the id fields below.
        p(4).Value = _VehicleRemovedRequestInfo.monAdditionalCharge

        p(5) = New SqlParameter("@intAssignedPound", SqlDbType.Int)
        ' A zero id is sent as SQL NULL instead of 0: intAssignedPound = 0 reaches the procedure
        ' as NULL while 7 arrives as 7. IIf evaluates both branches and returns Object, which
        ' Value accepts either way.
        p(5).Value = IIf(_VehicleRemovedRequestInfo.intAssignedPound = 0, DBNull.Value, _VehicleRemovedRequestInfo.intAssignedPound)

        p(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' The reason id and the enforcement vehicle id below follow the same zero-to-NULL rule as
        ' the pound id.
        p(6).Value = IIf(_VehicleRemovedRequestInfo.intReasonID = 0, DBNull.Value, _VehicleRemovedRequestInfo.intReasonID)

        p(7) = New SqlParameter("@intAssignedEnforcementVehicle", SqlDbType.Int)
        p(7).Value = IIf(_VehicleRemovedRequestInfo.intAssignedEnforcementVehicle = 0, DBNull.Value, _VehicleRemovedRequestInfo.intAssignedEnforcementVehicle)

        p(8) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        p(8).Value = _VehicleRemovedRequestInfo.nvLocaleID

        Try
            ' The single value returned by the procedure call is converted to a string and later
            ' reported as the success message.
            Dim result As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_VehicleRemoved]", p), String)

            ' Reaching this line means the procedure raised no error, so the code is fixed at
            ' "000" and the message carries whatever the procedure returned.
            _VehicleRemovedResponseInfo.ErrorCode = "000"
            _VehicleRemovedResponseInfo.ErrorMessage = result

        Catch exp As SqlClient.SqlException
            ' The procedure signals known conditions by raising an error whose message text is
            ' exactly a three-digit code, so the match is on Message, not Number. Any other SQL
            ' error keeps the server's own number and text.
            Select Case exp.Message
                Case "001"
                    _VehicleRemovedResponseInfo.ErrorCode = "001"
                    ' Code 001 is reported as a short fixed token, not as a sentence as in the
                    ' debt and warrant methods, so whatever displays ErrorMessage must handle that
                    ' token.
                    _VehicleRemovedResponseInfo.ErrorMessage = "WSFinishStateMovedState"
                Case Else
                    ' For unrecognised SQL errors, ErrorCode holds the server's error number
                    ' instead of one of the fixed codes, and the raw message is passed through.
                    _VehicleRemovedResponseInfo.ErrorCode = exp.Number
                    _VehicleRemovedResponseInfo.ErrorMessage = exp.Message
            End Select
        Catch ex As Exception
            ' Any non-SQL exception in the Try block is reported as "111" with the exception's own
            ' message. This includes an InvalidCastException from CType if the result cannot
            ' become a string.
            _VehicleRemovedResponseInfo.ErrorCode = "111"
            _VehicleRemovedResponseInfo.ErrorMessage = ex.Message

        Finally
            ' Clearing p only drops this method's reference to the parameter array.
            p = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Cancels a recorded removal through GTKT_SP_VehicleRemovalCancellation. It reads the
    ''' VehicleRemovalCancellationRequestInfo member directly, not an underscore field, and writes
    ''' VehicleRemovalCancellationResponseInfo.
    ''' </summary>
    Public Sub VehicleRemovalCancellation()

        Dim p As SqlParameter() = New SqlParameter(8) {}

        p(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        p(0).Value = VehicleRemovalCancellationRequestInfo.intTicketID

        p(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        p(1).Value = VehicleRemovalCancellationRequestInfo.intAttendantId

        p(2) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        p(2).Value = VehicleRemovalCancellationRequestInfo.dtEventDateTime

        ' The stage id is sent as given, including 0, unlike the reason id below.
        p(3) = New SqlParameter("@intStageId", SqlDbType.Int)
        p(3).Value = VehicleRemovalCancellationRequestInfo.intStageID

        p(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' The notes come from ntxtNotes here, while the other three methods read strNotes.
        p(4).Value = VehicleRemovalCancellationRequestInfo.ntxtNotes

        p(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        p(5).Value = IIf(VehicleRemovalCancellationRequestInfo.intReasonID = 0, DBNull.Value, VehicleRemovalCancellationRequestInfo.intReasonID)

        p(6) = New SqlParameter("@monRecalculateCharge", SqlDbType.Money)
        ' The recalculated charge is read from dcRecalculateCharge and sent as money without a
        ' zero check, so 0 reaches the procedure as 0.
        p(6).Value = VehicleRemovalCancellationRequestInfo.dcRecalculateCharge

        p(7) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        p(7).Value = VehicleRemovalCancellationRequestInfo.nvLocaleID


        Try
            Dim result As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_VehicleRemovalCancellation]", p), String)

            VehicleRemovalCancellationResponseInfo.ErrorCode = "000"
            VehicleRemovalCancellationResponseInfo.ErrorMessage = result

        Catch exp As SqlClient.SqlException
            ' Three procedure codes are recognised here: 001 and 002 map to fixed tokens and 003
            ' maps to ActionNotPermitted. Any other message falls through to the server's number
            ' and text.
            Select Case exp.Message
                Case "001"
                    VehicleRemovalCancellationResponseInfo.ErrorCode = "001"
                    VehicleRemovalCancellationResponseInfo.ErrorMessage = "WSVehicleRemovalcancellation1"
                Case "002"
                    VehicleRemovalCancellationResponseInfo.ErrorCode = "002"
                    VehicleRemovalCancellationResponseInfo.ErrorMessage = "WSVehicleRemovalcancellation2"
                Case "003"
                    VehicleRemovalCancellationResponseInfo.ErrorCode = "003"
                    VehicleRemovalCancellationResponseInfo.ErrorMessage = "ActionNotPermitted"
                Case Else
                    VehicleRemovalCancellationResponseInfo.ErrorCode = exp.Number
                    VehicleRemovalCancellationResponseInfo.ErrorMessage = exp.Message
            End Select
        Catch ex As Exception
            ' Non-SQL failures share the "111" code used by every method in this class section.
            VehicleRemovalCancellationResponseInfo.ErrorCode = "111"
            VehicleRemovalCancellationResponseInfo.ErrorMessage = ex.Message

        Finally
            p = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Confirms a debt registration through GTKT_SP_DebtRegistrationConfirmed, reading
    ''' _DebtRegistrationConfirmedRequestInfo and filling _DebtRegistrationConfirmedResponseInfo.
    ''' Its twelve parameters and its error handling match WarrantRequestConfirmed, so keeping the
    ''' two in step means editing both.
    ''' </summary>
    Public Sub DebtRegistrationConfirmed()

        Dim p As SqlParameter() = New SqlParameter(11) {}

        p(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        p(0).Value = _DebtRegistrationConfirmedRequestInfo.intAttendantId

        p(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        p(1).Value = _DebtRegistrationConfirmedRequestInfo.intTicketID

        p(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        p(2).Value = _DebtRegistrationConfirmedRequestInfo.intStageID

        p(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        p(3).Value = _DebtRegistrationConfirmedRequestInfo.dtEventDateTime

        p(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        p(4).Value = _DebtRegistrationConfirmedRequestInfo.strNotes

        p(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Convert.DBNull is the same value as DBNull.Value, so the reason id follows the same
        ' zero-to-NULL rule as in the removal methods.
        p(5).Value = IIf(_DebtRegistrationConfirmedRequestInfo.intReasonID = 0, Convert.DBNull, _DebtRegistrationConfirmedRequestInfo.intReasonID)

        p(6) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 200)
        ' The description becomes NULL when it is Nothing or empty, so the procedure cannot tell
        ' "" from Nothing. Any non-empty text is sent as given within the declared size of 200.
        If Not IsNothing(_DebtRegistrationConfirmedRequestInfo.nvDesc) Then
            If _DebtRegistrationConfirmedRequestInfo.nvDesc <> String.Empty Then
                p(6).Value = _DebtRegistrationConfirmedRequestInfo.nvDesc
            Else
                p(6).Value = DBNull.Value
            End If
        Else
            p(6).Value = DBNull.Value
        End If


        ' Status uses the same Nothing-or-empty-to-NULL rule as the description, with a declared
        ' size of 100.
        p(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 100)
        If Not IsNothing(_DebtRegistrationConfirmedRequestInfo.nvStatus) Then
            If _DebtRegistrationConfirmedRequestInfo.nvStatus <> String.Empty Then
                p(7).Value = _DebtRegistrationConfirmedRequestInfo.nvStatus
            Else
                p(7).Value = DBNull.Value
            End If
        Else
            p(7).Value = DBNull.Value
        End If

        p(8) = New SqlParameter("@intEventType", SqlDbType.Int)
        ' The event type and the event description id below become NULL when Nothing or zero: 0
        ' and an unset value both arrive as NULL, while 3 arrives as 3.
        If Not IsNothing(_DebtRegistrationConfirmedRequestInfo.intEventType) Then
            If _DebtRegistrationConfirmedRequestInfo.intEventType <> 0 Then
                p(8).Value = _DebtRegistrationConfirmedRequestInfo.intEventType
            Else
                p(8).Value = DBNull.Value
            End If
        Else
            p(8).Value = DBNull.Value
        End If

        p(9) = New SqlParameter("@intEventDesc", SqlDbType.Int)
        If Not IsNothing(_DebtRegistrationConfirmedRequestInfo.intEventDesc) Then
            If _DebtRegistrationConfirmedRequestInfo.intEventDesc <> 0 Then
                p(9).Value = _DebtRegistrationConfirmedRequestInfo.intEventDesc
            Else
                p(9).Value = DBNull.Value
            End If
        Else
            p(9).Value = DBNull.Value
        End If

        p(10) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        ' The payment flag has no zero check. Any value other than Nothing, including a false or
        ' zero flag, is sent as given, and only Nothing becomes NULL.
        If Not IsNothing(_DebtRegistrationConfirmedRequestInfo.bitPayment) Then
            p(10).Value = _DebtRegistrationConfirmedRequestInfo.bitPayment
        Else
            p(10).Value = DBNull.Value
        End If

        p(11) = New SqlParameter("@isBulkAction", SqlDbType.Bit)
        ' isBulkAction follows the same Nothing-only rule as the payment flag.
        If Not IsNothing(_DebtRegistrationConfirmedRequestInfo.isBulkAction) Then
            p(11).Value = _DebtRegistrationConfirmedRequestInfo.isBulkAction
        Else
            p(11).Value = DBNull.Value
        End If

        Try
            ' The call pattern is the same as in the removal methods: the procedure's returned
            ' value becomes the success message.
            Dim result As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure,
                                                                 "[dbo].[GTKT_SP_DebtRegistrationConfirmed]", p), String)

            _DebtRegistrationConfirmedResponseInfo.ErrorCode = "000"
            _DebtRegistrationConfirmedResponseInfo.ErrorMessage = result

        Catch exp As SqlClient.SqlException
            ' Unlike the removal methods, the known codes here are turned into full sentences for
            ' the user, and 100 is recognised as well as 001 and 002. Each Case compares the whole
            ' message, so the order of the branches does not change the result.
            Select Case exp.Message
                Case "001"
                    _DebtRegistrationConfirmedResponseInfo.ErrorCode = "001"
                    _DebtRegistrationConfirmedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "100"
                    _DebtRegistrationConfirmedResponseInfo.ErrorCode = "100"
                    _DebtRegistrationConfirmedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _DebtRegistrationConfirmedResponseInfo.ErrorCode = "002"
                    _DebtRegistrationConfirmedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                Case Else
                    ' As elsewhere, an unmatched SQL error passes through the server's error
                    ' number and raw text.
                    _DebtRegistrationConfirmedResponseInfo.ErrorCode = exp.Number
                    _DebtRegistrationConfirmedResponseInfo.ErrorMessage = exp.Message
            End Select
        Catch ex As Exception
            _DebtRegistrationConfirmedResponseInfo.ErrorCode = "111"
            _DebtRegistrationConfirmedResponseInfo.ErrorMessage = ex.Message

        Finally
            p = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Confirms a warrant request through GTKT_SP_WarrantRequestConfirmed, reading
    ''' _WarrantRequestConfirmedRequestInfo and writing _WarrantRequestConfirmedResponseInfo. It
    ''' uses the same twelve parameters, NULL rules and error codes as DebtRegistrationConfirmed.
    ''' </summary>
    Public Sub WarrantRequestConfirmed()

        Dim p As SqlParameter() = New SqlParameter(11) {}

        p(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        p(0).Value = _WarrantRequestConfirmedRequestInfo.intAttendantId

        p(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        p(1).Value = _WarrantRequestConfirmedRequestInfo.intTicketID

        p(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        p(2).Value = _WarrantRequestConfirmedRequestInfo.intStageID

        p(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        p(3).Value = _WarrantRequestConfirmedRequestInfo.dtEventDateTime

        p(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        p(4).Value = _WarrantRequestConfirmedRequestInfo.strNotes

        p(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' The reason id is sent as NULL when zero, exactly as in the debt method.
        p(5).Value = IIf(_WarrantRequestConfirmedRequestInfo.intReasonID = 0, Convert.DBNull, _WarrantRequestConfirmedRequestInfo.intReasonID)


        p(6) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 200)
        ' The description and status below keep the Nothing-or-empty-to-NULL rule, with declared
        ' sizes of 200 and 100.
        If Not IsNothing(_WarrantRequestConfirmedRequestInfo.nvDesc) Then
            If _WarrantRequestConfirmedRequestInfo.nvDesc <> String.Empty Then
                p(6).Value = _WarrantRequestConfirmedRequestInfo.nvDesc
            Else
                p(6).Value = DBNull.Value
            End If
        Else
            p(6).Value = DBNull.Value
        End If


        p(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 100)
        If Not IsNothing(_WarrantRequestConfirmedRequestInfo.nvStatus) Then
            If _WarrantRequestConfirmedRequestInfo.nvStatus <> String.Empty Then
                p(7).Value = _WarrantRequestConfirmedRequestInfo.nvStatus
            Else
                p(7).Value = DBNull.Value
            End If
        Else
            p(7).Value = DBNull.Value
        End If

        p(8) = New SqlParameter("@intEventType", SqlDbType.Int)
        ' The event type and event description id become NULL when Nothing or zero, matching the
        ' debt method.
        If Not IsNothing(_WarrantRequestConfirmedRequestInfo.intEventType) Then
            If _WarrantRequestConfirmedRequestInfo.intEventType <> 0 Then
                p(8).Value = _WarrantRequestConfirmedRequestInfo.intEventType
            Else
                p(8).Value = DBNull.Value
            End If
        Else
            p(8).Value = DBNull.Value
        End If

        p(9) = New SqlParameter("@intEventDesc", SqlDbType.Int)
        If Not IsNothing(_WarrantRequestConfirmedRequestInfo.intEventDesc) Then
            If _WarrantRequestConfirmedRequestInfo.intEventDesc <> 0 Then
                p(9).Value = _WarrantRequestConfirmedRequestInfo.intEventDesc
            Else
                p(9).Value = DBNull.Value
            End If
        Else
            p(9).Value = DBNull.Value
        End If

        p(10) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        ' The payment and bulk-action flags become NULL only when Nothing; any other value is sent
        ' unchanged.
        If Not IsNothing(_WarrantRequestConfirmedRequestInfo.bitPayment) Then
            p(10).Value = _WarrantRequestConfirmedRequestInfo.bitPayment
        Else
            p(10).Value = DBNull.Value
        End If

        p(11) = New SqlParameter("@isBulkAction", SqlDbType.Bit)
        If Not IsNothing(_WarrantRequestConfirmedRequestInfo.isBulkAction) Then
            p(11).Value = _WarrantRequestConfirmedRequestInfo.isBulkAction
        Else
            p(11).Value = DBNull.Value
        End If

        Try
            ' The value the procedure returns is taken as the success message, as in the other
            ' three methods.
            Dim result As String = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure,
                                                                 "[dbo].[GTKT_SP_WarrantRequestConfirmed]", p), String)

            _WarrantRequestConfirmedResponseInfo.ErrorCode = "000"
            _WarrantRequestConfirmedResponseInfo.ErrorMessage = result

        Catch exp As SqlClient.SqlException
            ' The same codes 001, 100 and 002 are matched against the exact message text the
            ' procedure raises.
            Select Case exp.Message
                Case "001"
                    _WarrantRequestConfirmedResponseInfo.ErrorCode = "001"
                    ' These sentences are copied word for word from DebtRegistrationConfirmed, so
                    ' a wording change must be made in both places.
                    _WarrantRequestConfirmedResponseInfo.ErrorMessage = "This PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check the PVT history to determine what action has been taken."
                Case "100"
                    _WarrantRequestConfirmedResponseInfo.ErrorCode = "100"
                    _WarrantRequestConfirmedResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _WarrantRequestConfirmedResponseInfo.ErrorCode = "002"
                    _WarrantRequestConfirmedResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check the PVT history to determine what action has been taken."
                Case Else
                    _WarrantRequestConfirmedResponseInfo.ErrorCode = exp.Number
                    _WarrantRequestConfirmedResponseInfo.ErrorMessage = exp.Message
            End Select
        Catch ex As Exception
            ' Any other exception inside the Try block ends up here with code "111" and its own
            ' message.
            _WarrantRequestConfirmedResponseInfo.ErrorCode = "111"
            _WarrantRequestConfirmedResponseInfo.ErrorMessage = ex.Message

        Finally
            p = Nothing
        End Try

    End Sub

#End Region

End Class
End Namespace
