' Moves a ticket through appeal, hearing and bailiff actions by calling one stored procedure per
' action and turning the outcome into a response object. Each public method reads its inputs from
' a matching request-info member on this instance and builds named SqlParameters. It runs the
' procedure through SqlHelper.ExecuteScalar against BO_Common.strConnStr, then writes ErrorCode
' and ErrorMessage into a matching response-info member. Callers must fill the request member
' before the call and read the response member afterwards to learn the outcome. Database failures
' are not rethrown: the procedure signals business conflicts by raising an error whose message is
' a short code, which is mapped here to text for the user.
Imports torriZa.DAL
Imports System.Data.SqlClient

Namespace BO
Partial Public Class BO_TicketTMA2004
    Implements IDisposable
#Region "PRIVATE VARIABLES"
#End Region

#Region "METHODS"

    ''' <summary>
    ''' Sends the appeal-acceptance action for one ticket, using seven values from
    ''' _MarkAppealAcceptanceReadyTMA2004RequestInfo, and reports the result only through
    ''' _MarkAppealAcceptanceReadyTMA2004ResponseInfo. Success is ErrorCode "000", mapped conflicts
    ''' are "001", "002" or "100", other SQL errors carry the server number, and any other failure
    ''' is "111".
    ''' </summary>
    Public Sub MarkAppealAcceptanceReadyTMA2004()
        '''''''''''''''''''''''''''''''''''
        ''' Mark Appeal Aceeptance Ready in TMA2004
        '''''''''''''''''''''''''''''''''''
        Dim arParams(6) As SqlParameter
        ' Parameters bind by name because the command type is StoredProcedure, so the order of
        ' this array need not match the procedure's declared order. The other methods list the
        ' same names in different orders.
        arParams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        arParams(0).Value = _MarkAppealAcceptanceReadyTMA2004RequestInfo.intTicketID
        arParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(1).Value = _MarkAppealAcceptanceReadyTMA2004RequestInfo.intAttendantID
        ' Notes go as NText, which has no fixed length, so long notes are not cut to a declared
        ' size here.
        arParams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        arParams(2).Value = _MarkAppealAcceptanceReadyTMA2004RequestInfo.strNotes
        arParams(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 means no reason and is sent as SQL NULL. For example, intReasonId = 0
        ' sends NULL, while 7 sends 7. IIf evaluates both arms before choosing, which is harmless
        ' here because both arms are plain reads.
        arParams(3).Value = IIf(_MarkAppealAcceptanceReadyTMA2004RequestInfo.intReasonId = 0, Convert.DBNull, _MarkAppealAcceptanceReadyTMA2004RequestInfo.intReasonId)
        arParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arParams(4).Value = _MarkAppealAcceptanceReadyTMA2004RequestInfo.dtEventDateTime
        arParams(5) = New SqlParameter("@intStageID", SqlDbType.Int)
        arParams(5).Value = _MarkAppealAcceptanceReadyTMA2004RequestInfo.intStageID
        arParams(6) = New SqlParameter("@bitLetter", SqlDbType.Bit)
        arParams(6).Value = _MarkAppealAcceptanceReadyTMA2004RequestInfo.bitLetter
        ' Every parameter is built before the Try, so an exception while building them reaches the
        ' caller unhandled. For example, a request member that is Nothing raises a
        ' NullReferenceException there instead of producing code 111.
        Try
            Dim strResult As String
            ' The scalar the procedure returns is converted implicitly to String. On success it
            ' becomes ErrorMessage, so the success text comes from the database rather than from
            ' this code.
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkAppealAcceptanceReadyTMA2004]", arParams)
            '''''''''''
            ' Record successfully inserted
            '''''''''''
            _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "000" 'success code
            _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = strResult
        Catch exSQL As SqlException
            Dim strErrorCode As String
            strErrorCode = exSQL.Message
            ' The procedure reports expected conflicts by raising an error whose whole message is
            ' a code, and the match is on the entire message text. A raised message of "002"
            ' yields ErrorCode "002" with the concurrent-change text. A message such as "002 "
            ' with a trailing space, or any ordinary server error, falls to Case Else.
            Select Case strErrorCode
                Case "001"
                    _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "001"
                    _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "002"
                    _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "002"
                    _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                ' Code 100 is the stage-transition refusal: the stage the ticket would move to is
                ' not in the allowed next-stage list.
                Case "100"
                    _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "100"
                    _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    ' Unrecognised SQL errors keep the server's error number as the code and the
                    ' server's own message as the text. Callers can tell them apart from the
                    ' mapped codes only by value.
                    _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorCode = exSQL.Number
                    _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = exSQL.Message
            End Select
        Catch ex As Exception
            ' Handler order matters. SqlException derives from Exception, so this general handler
            ' only sees failures that are not SqlExceptions, and it reports them with the fixed
            ' code 111. If the two handlers were swapped, every SQL error would become 111 and the
            ' code mapping above would never run.
            _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorCode = "111"
            _MarkAppealAcceptanceReadyTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Only the local array reference is cleared. The response member already holds the
            ' outcome, so this has no effect on what callers read.
            arParams = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends the return-from-rejected-StatDec action. It passes both the current stage and an
    ''' optional new stage, has no letter flag, and writes its outcome to
    ''' _ReturnFromStatDecRejectedTMA2004ResponseInfo using the same code scheme as the acceptance
    ''' action.
    ''' </summary>
    Public Sub ReturnFromStatDecRejectedTMA2004()
        ''''''''''''''''''''''''''''''
        ' Return From StatDec Rejected
        ''''''''''''''''''''''''''''''
        Dim arParams(6) As SqlParameter
        arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(0).Value = _ReturnFromStatDecRejectedTMA2004RequestInfo.intAttendantId
        arParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        arParams(1).Value = _ReturnFromStatDecRejectedTMA2004RequestInfo.intTicketID
        arParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        arParams(2).Value = _ReturnFromStatDecRejectedTMA2004RequestInfo.intStageID
        arParams(3) = New SqlParameter("@intnewStageID", SqlDbType.Int)
        ' A new stage of 0 means none was given and is sent as SQL NULL. For example,
        ' intnewStageID = 0 sends NULL, while 12 sends 12.
        arParams(3).Value = IIf(_ReturnFromStatDecRejectedTMA2004RequestInfo.intnewStageID = 0, DBNull.Value, _ReturnFromStatDecRejectedTMA2004RequestInfo.intnewStageID)
        arParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arParams(4).Value = _ReturnFromStatDecRejectedTMA2004RequestInfo.dtEventDateTime
        arParams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        arParams(5).Value = _ReturnFromStatDecRejectedTMA2004RequestInfo.strNotes
        arParams(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' DBNull.Value here and Convert.DBNull in other methods are the same DBNull instance, so
        ' both forms send SQL NULL.
        arParams(6).Value = IIf(_ReturnFromStatDecRejectedTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _ReturnFromStatDecRejectedTMA2004RequestInfo.intReasonID)
        Try
            Dim strResult As String
            ' Like the other actions, this uses a single ExecuteScalar call. There is no explicit
            ' transaction in this code, and any atomicity depends on the procedure itself.
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReturnFromStatDecRejectedTMA2004]", arParams)
            '''''''''''
            ' Ticket & Note successfully inserted
            '''''''''''
            _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorCode = "000" 'success code
            _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorMessage = strResult
        Catch exSQL As SqlException
            Dim strErrorCode As String
            strErrorCode = exSQL.Message
            ' This uses the same mapping as the appeal-ready actions: 001, 002 and 100 get fixed
            ' text, and any other SQL error keeps the server's number and message.
            Select Case strErrorCode
                Case "001"
                    _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorCode = "001"
                    _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "002"
                    _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorCode = "002"
                    _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorCode = "100"
                    _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorCode = exSQL.Number
                    _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorMessage = exSQL.Message
            End Select
        Catch ex As Exception
            ' Failures that are not SQL errors land here as 111. An example is a returned value
            ' that cannot be converted to String.
            _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorCode = "111"
            _ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Records a hearing date and an optional case number for a ticket. It uses the same optional
    ''' new-stage and reason handling as the StatDec return. With nine parameters, it sends the most
    ''' values of any action in this file.
    ''' </summary>
    Public Sub AddHearingDateTMA2004()
        ''''''''''''''''''''''''''''''
        ' Add Hearing Date on member for TMA2004
        ''''''''''''''''''''''''''''''
        Dim arParams(8) As SqlParameter
        arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(0).Value = _AddHearingDateTMA2004RequestInfo.intAttendantId
        arParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        arParams(1).Value = _AddHearingDateTMA2004RequestInfo.intTicketID
        arParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        arParams(2).Value = _AddHearingDateTMA2004RequestInfo.intStageID
        arParams(3) = New SqlParameter("@intnewStageID", SqlDbType.Int)
        arParams(3).Value = IIf(_AddHearingDateTMA2004RequestInfo.intnewStageID = 0, DBNull.Value, _AddHearingDateTMA2004RequestInfo.intnewStageID)
        arParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arParams(4).Value = _AddHearingDateTMA2004RequestInfo.dtEventDateTime
        arParams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        arParams(5).Value = _AddHearingDateTMA2004RequestInfo.strNotes
        arParams(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
        arParams(6).Value = IIf(_AddHearingDateTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, _AddHearingDateTMA2004RequestInfo.intReasonID)
        ' The case number is declared as NVarChar with a size of 50.
        arParams(7) = New SqlParameter("@nvCaseNumber", SqlDbType.NVarChar, 50)
        ' An empty case number is sent as SQL NULL. A case number of Nothing makes .Equals throw a
        ' NullReferenceException before the Try, so that error reaches the caller instead of the
        ' response member.
        arParams(7).Value = IIf(_AddHearingDateTMA2004RequestInfo.nvCaseNumber.Equals(String.Empty), Convert.DBNull, _AddHearingDateTMA2004RequestInfo.nvCaseNumber)
        arParams(8) = New SqlParameter("@dtHearingDate", SqlDbType.DateTime)
        ' The hearing date has no NULL mapping and is always sent as given. A Date earlier than
        ' the SQL datetime range, such as an unset DateTime.MinValue, raises a SqlTypeException
        ' during execution. That exception is not a SqlException, so it is reported as code 111.
        arParams(8).Value = _AddHearingDateTMA2004RequestInfo.dtHearingDate
        Try
            Dim strResult As String
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddHearingDateTMA2004]", arParams)
            '''''''''''
            ' Ticket & Note successfully inserted
            '''''''''''
            _AddHearingDateTMA2004ResponseInfo.ErrorCode = "000" 'success code
            _AddHearingDateTMA2004ResponseInfo.ErrorMessage = strResult
        Catch exSQL As SqlException
            Dim strErrorCode As String
            strErrorCode = exSQL.Message
            ' This action maps only 001 and 002. A raised "100" here falls to Case Else, giving
            ' the server's error number as ErrorCode and "100" as ErrorMessage.
            Select Case strErrorCode
                Case "001"
                    _AddHearingDateTMA2004ResponseInfo.ErrorCode = "001"
                    _AddHearingDateTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user, while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "002"
                    _AddHearingDateTMA2004ResponseInfo.ErrorCode = "002"
                    _AddHearingDateTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case Else
                    _AddHearingDateTMA2004ResponseInfo.ErrorCode = exSQL.Number
                    _AddHearingDateTMA2004ResponseInfo.ErrorMessage = exSQL.Message
            End Select
        Catch ex As Exception
            ' As in the other actions, this catches non-SQL failures during execution, including
            ' date-range errors on the two DateTime parameters.
            _AddHearingDateTMA2004ResponseInfo.ErrorCode = "111"
            _AddHearingDateTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends the appeal-rejection action. It matches the acceptance action parameter for parameter,
    ''' differing only in the procedure it calls and the request and response members it uses, so
    ''' both share the same inputs, NULL rules and codes.
    ''' </summary>
    Public Sub MarkAppealRejectionReadyTMA2004()
        ''''''''''''''''''''''''''''''''''''
        '   Mark Appeal Rejection Ready in TMA2004
        ''''''''''''''''''''''''''''''''''''
        Dim arParams(6) As SqlParameter
        arParams(0) = New SqlParameter("@intTicketID", SqlDbType.Int)
        arParams(0).Value = _MarkAppealRejectionReadyTMA2004RequestInfo.intTicketID
        arParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(1).Value = _MarkAppealRejectionReadyTMA2004RequestInfo.intAttendantID
        arParams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        arParams(2).Value = _MarkAppealRejectionReadyTMA2004RequestInfo.strNotes
        arParams(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 is sent as NULL, and any other value is passed through unchanged.
        arParams(3).Value = IIf(_MarkAppealRejectionReadyTMA2004RequestInfo.intReasonId = 0, Convert.DBNull, _MarkAppealRejectionReadyTMA2004RequestInfo.intReasonId)
        arParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arParams(4).Value = _MarkAppealRejectionReadyTMA2004RequestInfo.dtEventDateTime
        arParams(5) = New SqlParameter("@intStageID", SqlDbType.Int)
        arParams(5).Value = _MarkAppealRejectionReadyTMA2004RequestInfo.intStageID
        ' The letter flag is sent as a SQL bit in both appeal-ready actions, with no NULL mapping.
        arParams(6) = New SqlParameter("@bitLetter", SqlDbType.Bit)
        arParams(6).Value = _MarkAppealRejectionReadyTMA2004RequestInfo.bitLetter
        Try
            Dim strResult As String
            ' The returned scalar becomes the success message. If the procedure returns nothing,
            ' the message is Nothing while ErrorCode is still "000".
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkAppealRejectionReadyTMA2004]", arParams)
            '''''''''''
            ' Record successfully inserted
            '''''''''''
            _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorCode = "000" 'success code
            _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorMessage = strResult
        Catch exSQL As SqlException
            Dim strErrorCode As String
            strErrorCode = exSQL.Message
            ' Codes 001, 002 and 100 are mapped here, the same set as the acceptance action.
            Select Case strErrorCode
                Case "001"
                    _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorCode = "001"
                    _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "002"
                    _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorCode = "002"
                    _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorCode = "100"
                    _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorCode = exSQL.Number
                    _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorMessage = exSQL.Message
            End Select
        Catch ex As Exception
            _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorCode = "111"
            _MarkAppealRejectionReadyTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends the appeal-withdrawal action with six parameters: it has no letter flag and no
    ''' new-stage value. Its outcome is written to _MarkAppealWithdrawnTMA2004ResponseInfo, the same
    ''' way as the Sub actions.
    ''' </summary>
    Public Function MarkAppealWithdrawnTMA2004() As Boolean
        '''''''''''''''''''''''''''''
        ' Mark Appeal Withdrawn for TMA2004
        '''''''''''''''''''''''''''''
        Dim arParams(5) As SqlParameter
        arParams(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        arParams(0).Value = _MarkAppealWithdrawnTMA2004RequestInfo.intTicketID
        arParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(1).Value = _MarkAppealWithdrawnTMA2004RequestInfo.intAttendantID
        arParams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        arParams(2).Value = _MarkAppealWithdrawnTMA2004RequestInfo.strNotes
        arParams(3) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason of 0 is sent as NULL, so a withdrawal without a reason still reaches the
        ' procedure.
        arParams(3).Value = IIf(_MarkAppealWithdrawnTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _MarkAppealWithdrawnTMA2004RequestInfo.intReasonID)
        arParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arParams(4).Value = _MarkAppealWithdrawnTMA2004RequestInfo.dtEventDateTime
        arParams(5) = New SqlParameter("@intStageId", SqlDbType.Int)
        arParams(5).Value = _MarkAppealWithdrawnTMA2004RequestInfo.intStageID
        Try
            Dim strResult As String
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkAppealWithdrawnTMA2004]", arParams)
            '''''''''''
            ' Ticket successfully inserted
            '''''''''''
            _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorCode = "000" 'success code
            _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorMessage = strResult
        Catch exSQL As SqlException
            Dim strErrorCode As String
            strErrorCode = exSQL.Message
            ' Codes 001, 002 and 100 are all mapped here. Anything else keeps the server's number
            ' and message.
            Select Case strErrorCode
                Case "001"
                    _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorCode = "001"
                    _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user, while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "002"
                    _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorCode = "002"
                    _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorCode = "100"
                    _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorCode = exSQL.Number
                    _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorMessage = exSQL.Message
            End Select
        Catch ex As Exception
            ' Non-SQL failures during execution are reported as 111 with the exception's own
            ' message.
            _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorCode = "111"
            _MarkAppealWithdrawnTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends the bailiff-instruction action with an optional bailiff and an optional reason. Inputs
    ''' come from MarkBailiffInstructionReadyTMA2004RequestInfo. The outcome uses the same four code
    ''' paths as the appeal actions: "000", the mapped conflict codes, the server number, or "111".
    ''' </summary>
    Public Sub MarkBailiffInstructionReadyTMA2004()
        Dim arParams(6) As SqlParameter
        ' Setting up parameters
        arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        arParams(0).Value = MarkBailiffInstructionReadyTMA2004RequestInfo.intAttendantId
        arParams(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        arParams(1).Value = MarkBailiffInstructionReadyTMA2004RequestInfo.intTicketID
        arParams(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        arParams(2).Value = MarkBailiffInstructionReadyTMA2004RequestInfo.intStageID
        arParams(3) = New SqlParameter("@intBailiffID", SqlDbType.Int)
        ' A bailiff ID of 0 means no bailiff was chosen and is sent as SQL NULL, the same as the
        ' reason ID below. For example, intBailiffID = 0 with intReasonID = 3 sends NULL and 3.
        arParams(3).Value = IIf(MarkBailiffInstructionReadyTMA2004RequestInfo.intBailiffID = 0, Convert.DBNull, MarkBailiffInstructionReadyTMA2004RequestInfo.intBailiffID)
        arParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        arParams(4).Value = MarkBailiffInstructionReadyTMA2004RequestInfo.dtEventDateTime
        arParams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
        arParams(5).Value = MarkBailiffInstructionReadyTMA2004RequestInfo.strNotes
        arParams(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
        arParams(6).Value = IIf(MarkBailiffInstructionReadyTMA2004RequestInfo.intReasonID = 0, Convert.DBNull, MarkBailiffInstructionReadyTMA2004RequestInfo.intReasonID)
        Try
            Dim strResult As String

            ' Execute StoreProcedure
            strResult = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MarkBailiffInstructionReadyTMA2004]", arParams)

            ' Record successfully inserted
            MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorCode = "000" 'success code
            ' The success text is whatever scalar the procedure returned, converted to String.
            MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorMessage = strResult
        Catch exSQL As SqlException
            Dim strErrorCode As String
            strErrorCode = exSQL.Message
            ' This matches the whole raised message against 001, 002 and 100. Any other SQL error
            ' keeps the server's number and message.
            Select Case strErrorCode
                Case "001"
                    _MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorCode = "001"
                    _MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "002"
                    _MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorCode = "002"
                    _MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case "100"
                    Me.MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorCode = "100"
                    Me.MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case Else
                    Me.MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorCode = exSQL.Number
                    Me.MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorMessage = exSQL.Message
            End Select

        Catch ex As Exception
            ' Only failures that are not SqlExceptions reach this handler, and they are reported
            ' as code 111.
            Me.MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorCode = "111"
            Me.MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Clears the local parameter array after every path, whether it succeeded or failed.
            arParams = Nothing
        End Try
    End Sub

#End Region


End Class
End Namespace
