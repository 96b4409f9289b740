' Records four ticket actions (appeal postponement request, appeal contested, debt registration
' confirmed and warrant request confirmed) by running one stored procedure per action through
' SqlHelper.ExecuteScalar on BO_Common.strConnStr. Each method reads its inputs from a
' request-info member of the partial class and writes the outcome into a matching response-info
' member. A caller must therefore fill the request member first and read ErrorCode and
' ErrorMessage afterwards, since no value is returned. ErrorCode "000" marks success and carries
' the procedure's scalar result as the message; "001", "002" and "100" are codes the procedure
' raises as message text and are replaced with readable text; other SQL errors keep their error
' number; any other exception during the call gives "111". The debt and warrant methods also send
' six optional values, each as NULL when absent.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Object
Imports System.Web
Imports torriZa.DAL
Imports System.Data.SqlTypes
Imports System.Data
Imports System.Collections.Generic
Imports Microsoft.Win32

Namespace BO
Partial Public Class BO_TicketTMA2004
    Implements IDisposable

#Region " Appeal Postponement Request Requirement (UC21) "

    ''' <summary>
    ''' Sends six values from _AppealPostponementRequestTMA2004RequestInfo to
    ''' GTKT_SP_AppealPostponementRequestTMA2004 and fills
    ''' _AppealPostponementRequestTMA2004ResponseInfo. Exceptions raised while the parameters are
    ''' built, before the Try, are not caught and reach the caller.
    ''' </summary>
    Public Sub AppealPostponementRequestTMA2004()
        ' In Visual Basic the 5 is the upper bound, so the array has six slots, indexes 0 to 5,
        ' one per parameter filled below. Adding a parameter means raising this bound too.
        Dim _Params(5) As SqlParameter
        'fill parameters
        _Params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        _Params(0).Value = _AppealPostponementRequestTMA2004RequestInfo.intAttendantId
        _Params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        _Params(1).Value = _AppealPostponementRequestTMA2004RequestInfo.intTicketID
        _Params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        _Params(2).Value = _AppealPostponementRequestTMA2004RequestInfo.intStageID
        _Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        _Params(3).Value = _AppealPostponementRequestTMA2004RequestInfo.dtEventDateTime
        _Params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        _Params(4).Value = _AppealPostponementRequestTMA2004RequestInfo.strNotes
        _Params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason ID of 0 means no reason and is sent as SQL NULL, so 0 becomes NULL while 7 is
        ' passed as 7. IIf returns Object, which lets the two branches have different types.
        _Params(5).Value = IIf(_AppealPostponementRequestTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _AppealPostponementRequestTMA2004RequestInfo.intReasonID)
        'define the return var
        Dim strReturn As String


        Try
            ' If the scalar comes back as DBNull, CType to String fails and the general catch
            ' reports code "111". A Nothing result stays Nothing and still counts as success.
            strReturn = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AppealPostponementRequestTMA2004]", _Params), String)
            ' The code is set before the message, so a success response always pairs "000" with
            ' whatever text the procedure returned, which may be Nothing.
            _AppealPostponementRequestTMA2004ResponseInfo.ErrorCode = "000"
            _AppealPostponementRequestTMA2004ResponseInfo.ErrorMessage = strReturn
        Catch SPException As SqlException
            ' The whole message text is compared, so the procedure must raise exactly "001", "002"
            ' or "100". A message such as "001: cancelled" falls to Case Else and is shown raw
            ' with its error number.
            Select Case SPException.Message
                Case "001"
                    _AppealPostponementRequestTMA2004ResponseInfo.ErrorCode = "001"
                    _AppealPostponementRequestTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _AppealPostponementRequestTMA2004ResponseInfo.ErrorCode = "100"
                    _AppealPostponementRequestTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _AppealPostponementRequestTMA2004ResponseInfo.ErrorCode = "002"
                    _AppealPostponementRequestTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case Else
                    ' Number is an Integer stored into the string ErrorCode by implicit
                    ' conversion, so error 547 becomes "547". Callers can tell it from the mapped
                    ' codes only by value.
                    _AppealPostponementRequestTMA2004ResponseInfo.ErrorCode = SPException.Number
                    _AppealPostponementRequestTMA2004ResponseInfo.ErrorMessage = SPException.Message
            End Select
        Catch Exception As Exception
            ' Any non-SQL failure inside the Try, such as the failed cast above, is reported as
            ' "111" with the exception's own message, so the method does not throw from here.
            _AppealPostponementRequestTMA2004ResponseInfo.ErrorCode = "111"
            _AppealPostponementRequestTMA2004ResponseInfo.ErrorMessage = Exception.Message
        Finally
            _Params = Nothing
        End Try

    End Sub
#End Region

#Region " Appeal Contested Requirement (UC22) "

    ''' <summary>
    ''' Same steps as the postponement request, run against GTKT_SP_AppealContestedTMA2004 with
    ''' input from _AppealContestedTMA2004ReqeustInfo and output into
    ''' _AppealContestedTMA2004ResponseInfo. The three mapped codes and their texts match the
    ''' postponement method.
    ''' </summary>
    Public Sub AppealContestedTMA2004()
        Dim _Params(5) As SqlParameter
        'fill parameters
        _Params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        _Params(0).Value = _AppealContestedTMA2004ReqeustInfo.intAttendantId
        _Params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        _Params(1).Value = _AppealContestedTMA2004ReqeustInfo.intTicketID
        _Params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        _Params(2).Value = _AppealContestedTMA2004ReqeustInfo.intStageID
        _Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        _Params(3).Value = _AppealContestedTMA2004ReqeustInfo.dtEventDateTime
        _Params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        _Params(4).Value = _AppealContestedTMA2004ReqeustInfo.strNotes
        _Params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' As in the postponement method, reason 0 is sent as NULL and any other ID as given.
        _Params(5).Value = IIf(_AppealContestedTMA2004ReqeustInfo.intReasonID = 0, DBNull.Value, _AppealContestedTMA2004ReqeustInfo.intReasonID)
        'define the return var
        Dim strReturn As String


        Try
            ' A DBNull scalar from this procedure ends as code "111", as in the postponement call,
            ' while a Nothing result gives "000" with a Nothing message.
            strReturn = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AppealContestedTMA2004]", _Params), String)
            _AppealContestedTMA2004ResponseInfo.ErrorCode = "000"
            _AppealContestedTMA2004ResponseInfo.ErrorMessage = strReturn
        Catch SPException As SqlException
            Select Case SPException.Message
                Case "001"
                    _AppealContestedTMA2004ResponseInfo.ErrorCode = "001"
                    _AppealContestedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _AppealContestedTMA2004ResponseInfo.ErrorCode = "100"
                    _AppealContestedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _AppealContestedTMA2004ResponseInfo.ErrorCode = "002"
                    _AppealContestedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case Else
                    ' Unmapped SQL errors here also report the numeric error number, converted to
                    ' text, as the code.
                    _AppealContestedTMA2004ResponseInfo.ErrorCode = SPException.Number
                    _AppealContestedTMA2004ResponseInfo.ErrorMessage = SPException.Message
            End Select
        Catch Exception As Exception
            _AppealContestedTMA2004ResponseInfo.ErrorCode = "111"
            _AppealContestedTMA2004ResponseInfo.ErrorMessage = Exception.Message
        Finally
            _Params = Nothing
        End Try

    End Sub
#End Region

#Region " Registration Confirmed for Debt Requirement (UC32) "

    ''' <summary>
    ''' Builds twelve parameters: the six shared with the appeal methods plus description, status,
    ''' event type, event description, payment flag and bulk flag. It then calls
    ''' GTKT_SP_DebtRegistrationConfirmedTMA2004 and writes
    ''' _DebtRegistrationConfirmedTMA2004ResponseInfo.
    ''' </summary>
    Public Sub DebtRegistrationConfirmedTMA2004()
        ' Upper bound 11 gives twelve slots, indexes 0 to 11, matching the twelve parameters
        ' below.
        Dim _Params(11) As SqlParameter
        'fill parameters
        _Params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        _Params(0).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.intAttendantId
        _Params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        _Params(1).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.intTicketID
        _Params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        _Params(2).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.intStageID
        _Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        _Params(3).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.dtEventDateTime
        _Params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        _Params(4).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.strNotes
        _Params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        _Params(5).Value = IIf(_DebtRegistrationConfirmedTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _
                              _DebtRegistrationConfirmedTMA2004RequestInfo.intReasonID)
        ' Size 200 caps the description; ADO.NET truncates a longer input string to 200 characters
        ' rather than raising an error.
        _Params(6) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 200)
        ' Both Nothing and an empty string are sent as NULL, so the procedure sees no description.
        ' A string of spaces is not empty and is sent as is.
        If Not IsNothing(_DebtRegistrationConfirmedTMA2004RequestInfo.nvDesc) _
            AndAlso _DebtRegistrationConfirmedTMA2004RequestInfo.nvDesc <> String.Empty Then
            _Params(6).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.nvDesc
        Else
            _Params(6).Value = DBNull.Value
        End If
        ' Status follows the same rule with a 100-character size: Nothing or "" becomes NULL.
        _Params(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 100)
        If Not IsNothing(_DebtRegistrationConfirmedTMA2004RequestInfo.nvStatus) _
                AndAlso _DebtRegistrationConfirmedTMA2004RequestInfo.nvStatus <> String.Empty Then
            _Params(7).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.nvStatus
        Else
            _Params(7).Value = DBNull.Value
        End If
        _Params(8) = New SqlParameter("@intEventType", SqlDbType.Int)
        ' Zero counts as absent for the event type, so 0 becomes NULL and 4 is sent as 4.
        If Not IsNothing(_DebtRegistrationConfirmedTMA2004RequestInfo.intEventType) _
                AndAlso _DebtRegistrationConfirmedTMA2004RequestInfo.intEventType <> 0 Then
            _Params(8).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.intEventType
        Else
            _Params(8).Value = DBNull.Value
        End If
        _Params(9) = New SqlParameter("@intEventDesc", SqlDbType.Int)
        ' The event description is an integer with the same rule: zero is sent as NULL.
        If Not IsNothing(_DebtRegistrationConfirmedTMA2004RequestInfo.intEventDesc) _
                AndAlso _DebtRegistrationConfirmedTMA2004RequestInfo.intEventDesc <> 0 Then
            _Params(9).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.intEventDesc
        Else
            _Params(9).Value = DBNull.Value
        End If
        _Params(10) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        ' Only Nothing becomes NULL for the payment flag. False is a real value and is sent as bit
        ' 0, unlike the integer fields, where 0 means absent.
        If Not IsNothing(_DebtRegistrationConfirmedTMA2004RequestInfo.bitPayment) Then
            _Params(10).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.bitPayment
        Else
            _Params(10).Value = DBNull.Value
        End If
        _Params(11) = New SqlParameter("@isBulkAction", SqlDbType.Bit)
        ' The bulk-action flag follows the payment flag's rule: False is sent as 0, and only
        ' Nothing becomes NULL.
        If Not IsNothing(_DebtRegistrationConfirmedTMA2004RequestInfo.isBulkAction) Then
            _Params(11).Value = _DebtRegistrationConfirmedTMA2004RequestInfo.isBulkAction
        Else
            _Params(11).Value = DBNull.Value
        End If

        'define the return var
        Dim strReturn As String


        Try
            strReturn = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_DebtRegistrationConfirmedTMA2004]", _Params), String)
            _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorCode = "000"
            _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorMessage = strReturn
        Catch SPException As SqlException
            ' Same exact-text matching as the appeal methods; only "001", "002" and "100" get
            ' readable messages.
            Select Case SPException.Message
                Case "001"
                    _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorCode = "001"
                    _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorCode = "100"
                    _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorCode = "002"
                    ' This "002" text differs from the other three methods: it blames the ticket's
                    ' current stage rather than another user's change.
                    _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorMessage = "This action can not be performed for this ticket as current stage of this ticket is not allowing this operation to be performed.Please contact your administrator quoting this error."
                Case Else
                    _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorCode = SPException.Number
                    _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorMessage = SPException.Message
            End Select
        Catch Exception As Exception
            ' "111" again covers non-SQL failures, including a DBNull scalar that fails the String
            ' cast.
            _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorCode = "111"
            _DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorMessage = Exception.Message
        Finally
            _Params = Nothing
        End Try

    End Sub
#End Region

#Region " Warrant Request Confirmed Requirement (UC33) "

    ''' <summary>
    ''' Same twelve parameters and the same NULL rules as the debt method, sent to
    ''' GTKT_SP_WarrantRequestConfirmedTMA2004 from _WarrantRequestConfirmedTMA2004RequestInfo, with
    ''' the result in _WarrantRequestConfirmedTMA2004ResponseInfo. Its "002" text matches the appeal
    ''' methods, not the debt method.
    ''' </summary>
    Public Sub WarrantRequestConfirmedTMA2004()
        Dim _Params(11) As SqlParameter
        'fill parameters
        _Params(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        _Params(0).Value = _WarrantRequestConfirmedTMA2004RequestInfo.intAttendantId
        _Params(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        _Params(1).Value = _WarrantRequestConfirmedTMA2004RequestInfo.intTicketID
        _Params(2) = New SqlParameter("@intStageID", SqlDbType.Int)
        _Params(2).Value = _WarrantRequestConfirmedTMA2004RequestInfo.intStageID
        _Params(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        _Params(3).Value = _WarrantRequestConfirmedTMA2004RequestInfo.dtEventDateTime
        _Params(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        _Params(4).Value = _WarrantRequestConfirmedTMA2004RequestInfo.strNotes
        _Params(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        ' Reason 0 is sent as NULL here as well, so callers with no reason leave the ID at 0.
        _Params(5).Value = IIf(_WarrantRequestConfirmedTMA2004RequestInfo.intReasonID = 0, DBNull.Value, _
                              _WarrantRequestConfirmedTMA2004RequestInfo.intReasonID)
        _Params(6) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 200)
        ' For description and status, Nothing or "" become NULL, while any other text, up to the
        ' parameter size, is sent as given.
        If Not IsNothing(_WarrantRequestConfirmedTMA2004RequestInfo.nvDesc) _
            AndAlso _WarrantRequestConfirmedTMA2004RequestInfo.nvDesc <> String.Empty Then
            _Params(6).Value = _WarrantRequestConfirmedTMA2004RequestInfo.nvDesc
        Else
            _Params(6).Value = DBNull.Value
        End If
        _Params(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 100)
        If Not IsNothing(_WarrantRequestConfirmedTMA2004RequestInfo.nvStatus) _
                AndAlso _WarrantRequestConfirmedTMA2004RequestInfo.nvStatus <> String.Empty Then
            _Params(7).Value = _WarrantRequestConfirmedTMA2004RequestInfo.nvStatus
        Else
            _Params(7).Value = DBNull.Value
        End If
        _Params(8) = New SqlParameter("@intEventType", SqlDbType.Int)
        ' For event type and event description, 0 becomes NULL and any other number is sent
        ' unchanged.
        If Not IsNothing(_WarrantRequestConfirmedTMA2004RequestInfo.intEventType) _
                AndAlso _WarrantRequestConfirmedTMA2004RequestInfo.intEventType <> 0 Then
            _Params(8).Value = _WarrantRequestConfirmedTMA2004RequestInfo.intEventType
        Else
            _Params(8).Value = DBNull.Value
        End If
        _Params(9) = New SqlParameter("@intEventDesc", SqlDbType.Int)
        If Not IsNothing(_WarrantRequestConfirmedTMA2004RequestInfo.intEventDesc) _
                AndAlso _WarrantRequestConfirmedTMA2004RequestInfo.intEventDesc <> 0 Then
            _Params(9).Value = _WarrantRequestConfirmedTMA2004RequestInfo.intEventDesc
        Else
            _Params(9).Value = DBNull.Value
        End If
        _Params(10) = New SqlParameter("@bitPayment", SqlDbType.Bit)
        ' For the payment and bulk flags, False is sent as 0 and only Nothing becomes NULL.
        If Not IsNothing(_WarrantRequestConfirmedTMA2004RequestInfo.bitPayment) Then
            _Params(10).Value = _WarrantRequestConfirmedTMA2004RequestInfo.bitPayment
        Else
            _Params(10).Value = DBNull.Value
        End If
        _Params(11) = New SqlParameter("@isBulkAction", SqlDbType.Bit)
        If Not IsNothing(_WarrantRequestConfirmedTMA2004RequestInfo.isBulkAction) Then
            _Params(11).Value = _WarrantRequestConfirmedTMA2004RequestInfo.isBulkAction
        Else
            _Params(11).Value = DBNull.Value
        End If

        'define the return var
        Dim strReturn As String


        Try
            ' On success the scalar result, cast to String, becomes the message beside code "000".
            strReturn = CType(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_WarrantRequestConfirmedTMA2004]", _Params), String)
            _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode = "000"
            _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = strReturn
        Catch SPException As SqlException
            Select Case SPException.Message
                Case "001"
                    _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode = "001"
                    _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = "this PVT has been cancelled by another user while you were setting up the action. This operation has been stopped. Please check this PVT history to determine what action has been taken."
                Case "100"
                    _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode = "100"
                    _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = "This operation is not permitted on this PVT, due to the fact that the stage in which this PVT is going to be moved is not in the list of next allowed stage list."
                Case "002"
                    _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode = "002"
                    _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = "This action is not now permitted on this PVT as another user has moved it into a state where this action is not permitted. Please check this PVT history to determine what action has been taken."
                Case Else
                    ' SQL errors with any other message keep their number as the code and the
                    ' server's text as the message.
                    _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode = SPException.Number
                    _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = SPException.Message
            End Select
        Catch Exception As Exception
            ' Non-SQL failures inside the Try end as "111", so the method returns normally in
            ' every caught case.
            _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode = "111"
            _WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = Exception.Message
        Finally
            _Params = Nothing
        End Try

    End Sub
#End Region


End Class
End Namespace
