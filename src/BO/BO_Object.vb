' Runs a set of case actions against SQL Server stored procedures: adding notes, attaching a
' document, assigning and unassigning, recording a phone call or visit, changing payment dates,
' undoing the last action, moving to another stage and recording a court result. Each action is a
' pair of properties plus one method. The caller sets the request object, calls the method, then
' reads ErrorCode and ErrorMessage from the matching response object. Every method copies request
' fields into named SqlParameters, calls SqlHelper.ExecuteScalar with BO_Common.strConnStr, and
' writes "000" with the scalar result on success. It maps a SqlException whose whole message is a
' short code such as "001" to a resource key, and writes "111" for other exceptions raised inside
' the Try. The actions share no state beyond the connection string, so they can be called in any
' order.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports torriZa.SharedCode
Imports torriZa.torriZa_CmnObj
Imports torriZa.Attendant
Imports System.Web
Namespace BO
''' <summary>
''' Implements IDisposable, but the instance holds no connections or other resources of its own,
''' because each SqlHelper call is given the connection string rather than an open connection.
''' </summary>
Public Class BO_Object
    Implements IDisposable
    ''' <summary>
    ''' Request fields start as Nothing and must be assigned through their properties before the
    ''' matching method runs. Parameter building happens before each Try, so a missing request
    ''' throws NullReferenceException straight to the caller instead of being reported in the
    ''' response.
    ''' </summary>
    Private _AddNotesRequestInfo As AddNotesRequestInfo
    ''' <summary>
    ''' Response objects are created up front and reused, so a second call on the same instance
    ''' overwrites the ErrorCode and ErrorMessage left by the first.
    ''' </summary>
    Private _AddNotesResponseInfo As New AddNotesResponseInfo
    Private _AddDocumentRequestInfo As addDocumentRequestInfo
    Private _AddDocumentResponseInfo As New addDocumentResponseInfo

    Private _assignObjectRequestInfo As assignObjectRequestInfo
    Private _assignObjectResponseInfo As New assignObjectResponseInfo

    Private _UnassignObjectRequestInfo As UnassignObjectRequestInfo
    Private _UnassignObjectResponseInfo As New UnassignObjectResponseInfo

    Private _RecordPhoneCallVisitRequestInfo As RecordPhoneCallVisitRequestInfo
    Private _RecordPhoneCallVisitResponseInfo As New RecordPhoneCallVisitResponseInfo

    ''' <summary>
    ''' These two pairs are Public fields as well as being behind properties, so callers can reach
    ''' the same objects either way. Replacing one through either route changes what the next call
    ''' reads or writes.
    ''' </summary>
    Public _modifyPaymentDateResponseInfo As New ModifyPaymentDateResponseInfo
    Public _modifyPaymentDateRequestInfo As ModifyPaymentDateRequestInfo
    Public _undoLastActionRequestInfo As UndoLastActionRequestInfo
    Public _undoLastActionResponseInfo As New UndoLastActionResponseInfo
    Private _moveToOtherStageRequestInfo As MoveToOtherStageRequestInfo
    Private _moveToOtherStageResponseInfo As New MoveToOtherStageResponseInfo

    Private _CourtResultObjectRequestInfo As CourtResultObjectRequestInfo
    Private _CourtResultObjectResponseInfo As New CourtResultObjectResponseInfo

    ''' <summary>
    ''' Plain pass-through property with no validation or copying. The object the caller sets is the
    ''' one AddNotes reads from.
    ''' </summary>
    Public Property AddNotesRequestInfo() As AddNotesRequestInfo
        Get
            Return Me._AddNotesRequestInfo
        End Get
        Set(ByVal Value As AddNotesRequestInfo)
            Me._AddNotesRequestInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the object that AddNotes writes its outcome into. Callers holding the
    ''' old reference will not see later results.
    ''' </summary>
    Public Property AddNotesResponseInfo() As AddNotesResponseInfo
        Get
            Return Me._AddNotesResponseInfo
        End Get
        Set(ByVal Value As AddNotesResponseInfo)
            Me._AddNotesResponseInfo = Value
        End Set
    End Property

    Public Property AddDocumentRequestInfo() As addDocumentRequestInfo
        Get
            Return Me._AddDocumentRequestInfo
        End Get
        Set(ByVal Value As addDocumentRequestInfo)
            Me._AddDocumentRequestInfo = Value
        End Set
    End Property

    Public Property AddDocumentResponseInfo() As addDocumentResponseInfo
        Get
            Return Me._AddDocumentResponseInfo
        End Get
        Set(ByVal Value As addDocumentResponseInfo)
            Me._AddDocumentResponseInfo = Value
        End Set
    End Property


    ''' <summary>
    ''' The request read by assign. Callers must set it before calling assign, or parameter building
    ''' fails with NullReferenceException.
    ''' </summary>
    Public Property assignObjectRequestInfo() As assignObjectRequestInfo
        Get
            Return Me._assignObjectRequestInfo
        End Get
        Set(ByVal Value As assignObjectRequestInfo)
            Me._assignObjectRequestInfo = Value
        End Set
    End Property

    Public Property assignObjectResponseInfo() As assignObjectResponseInfo
        Get
            Return Me._assignObjectResponseInfo
        End Get
        Set(ByVal Value As assignObjectResponseInfo)
            Me._assignObjectResponseInfo = Value
        End Set
    End Property
    Public Property UnassignObjectRequestInfo() As UnassignObjectRequestInfo
        Get
            Return Me._UnassignObjectRequestInfo
        End Get
        Set(ByVal Value As UnassignObjectRequestInfo)
            Me._UnassignObjectRequestInfo = Value
        End Set
    End Property

    Public Property UnassignObjectResponseInfo() As UnassignObjectResponseInfo
        Get
            Return Me._UnassignObjectResponseInfo
        End Get
        Set(ByVal Value As UnassignObjectResponseInfo)
            Me._UnassignObjectResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The request read by RecordPhoneCallVisit, which maps more fields than any other action here:
    ''' behaviour flags, visitor details and an optional assignee.
    ''' </summary>
    Public Property RecordPhoneCallVisitRequestInfo() As RecordPhoneCallVisitRequestInfo
        Get
            Return Me._RecordPhoneCallVisitRequestInfo
        End Get
        Set(ByVal Value As RecordPhoneCallVisitRequestInfo)
            Me._RecordPhoneCallVisitRequestInfo = Value
        End Set
    End Property

    Public Property RecordPhoneCallVisitResponseInfo() As RecordPhoneCallVisitResponseInfo
        Get
            Return Me._RecordPhoneCallVisitResponseInfo
        End Get
        Set(ByVal Value As RecordPhoneCallVisitResponseInfo)
            Me._RecordPhoneCallVisitResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Reaches the same object as the Public field _modifyPaymentDateRequestInfo.
    ''' </summary>
    Public Property modifyPaymentDateRequestInfo() As ModifyPaymentDateRequestInfo
        Get
            Return Me._modifyPaymentDateRequestInfo
        End Get
        Set(ByVal Value As ModifyPaymentDateRequestInfo)
            Me._modifyPaymentDateRequestInfo = Value
        End Set
    End Property

    Public Property modifyPaymentDateResponseInfo() As ModifyPaymentDateResponseInfo
        Get
            Return Me._modifyPaymentDateResponseInfo
        End Get
        Set(ByVal Value As ModifyPaymentDateResponseInfo)
            Me._modifyPaymentDateResponseInfo = Value
        End Set
    End Property

    Public Property undoLastActionResponseInfo() As UndoLastActionResponseInfo
        Get
            Return Me._undoLastActionResponseInfo
        End Get
        Set(ByVal Value As UndoLastActionResponseInfo)
            Me._undoLastActionResponseInfo = Value
        End Set
    End Property

    Public Property undoLastActionRequestInfo() As UndoLastActionRequestInfo
        Get
            Return Me._undoLastActionRequestInfo
        End Get
        Set(ByVal Value As UndoLastActionRequestInfo)
            Me._undoLastActionRequestInfo = Value
        End Set
    End Property

    Public Property moveToOtherStageRequestInfo() As MoveToOtherStageRequestInfo
        Get
            Return Me._moveToOtherStageRequestInfo
        End Get
        Set(ByVal Value As MoveToOtherStageRequestInfo)
            Me._moveToOtherStageRequestInfo = Value
        End Set
    End Property

    Public Property moveToOtherStageResponseInfo() As MoveToOtherStageResponseInfo
        Get
            Return Me._moveToOtherStageResponseInfo
        End Get
        Set(ByVal Value As MoveToOtherStageResponseInfo)
            Me._moveToOtherStageResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' The request read by CourtResult, which uses only the ticket, attendant, notes, result id and
    ''' locale from it.
    ''' </summary>
    Public Property CourtResultObjectRequestInfo() As CourtResultObjectRequestInfo
        Get
            Return Me._CourtResultObjectRequestInfo
        End Get
        Set(ByVal Value As CourtResultObjectRequestInfo)
            Me._CourtResultObjectRequestInfo = Value
        End Set
    End Property
    Public Property CourtResultObjectResponseInfo() As CourtResultObjectResponseInfo
        Get
            Return Me._CourtResultObjectResponseInfo
        End Get
        Set(ByVal Value As CourtResultObjectResponseInfo)
            Me._CourtResultObjectResponseInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Sends a note to GTKT_SP_AddNotesGeneric. The outcome is written only to
    ''' AddNotesResponseInfo, so callers should inspect ErrorCode there: "000" for success, a
    ''' procedure code, a SQL error number, or "111".
    ''' </summary>
    Public Function AddNotes() As Boolean

        Dim strmsg As String
        Dim ReturnValue As String

        Dim arParams(13) As SqlParameter
        arParams(0) = New SqlParameter("@intTicketId", SqlDbType.Int)
        arParams(0).Value = Me._AddNotesRequestInfo.intTicketID

        arParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int) ' /*User who executes the opeation*/
        arParams(1).Value = Me._AddNotesRequestInfo.intAttendantID
        arParams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' Both Nothing and "" become SQL NULL, so the procedure cannot tell an empty note from a
        ' missing one.
        If String.IsNullOrEmpty(Me._AddNotesRequestInfo.strNotes) Then
            arParams(2).Value = DBNull.Value
        Else
            arParams(2).Value = Me._AddNotesRequestInfo.strNotes
        End If

        arParams(3) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int) 'user who is assigned the object
        arParams(3).Value = Me._AddNotesRequestInfo.intAttendantAssigned
        arParams(4) = New SqlParameter("@intStageId", SqlDbType.Int)
        arParams(4).Value = Me._AddNotesRequestInfo.intStageID
        arParams(5) = New SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason id of 0 means no reason and is sent as NULL. For example, 0 is sent as NULL and
        ' 12 is sent as 12. IIf evaluates both arms, which is harmless here because both are plain
        ' values.
        arParams(5).Value = IIf(Me._AddNotesRequestInfo.intReasonID = 0, DBNull.Value, Me._AddNotesRequestInfo.intReasonID)
        arParams(6) = New SqlParameter("@intSourceType", SqlDbType.Int)
        arParams(6).Value = Me._AddNotesRequestInfo.intSourceType

        ' A fixed Size of 200 makes SqlClient truncate longer input strings to 200 characters
        ' rather than raising an error.
        arParams(7) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        arParams(7).Value = Me._AddNotesRequestInfo.strDescCol

        arParams(8) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        arParams(8).Value = Me._AddNotesRequestInfo.intEventDescID

        arParams(9) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arParams(9).Value = Me._AddNotesRequestInfo.intEventTypeID

        arParams(10) = New SqlParameter("@intOperationID", SqlDbType.Int)
        arParams(10).Value = Me._AddNotesRequestInfo.intOperationID

        arParams(11) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arParams(11).Value = Me._AddNotesRequestInfo.strStatus

        ' Locale is passed through so the procedure can work with locale-specific text. A value
        ' longer than 10 characters is cut to the parameter size.
        arParams(12) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(12).Value = Me._AddNotesRequestInfo.nvLocaleID

        Dim strSourceTypeDesc As String = Me._AddNotesRequestInfo.nvSourceTypeDesc

        Try

            ' ExecuteScalar returns the first column of the first row. It is converted to String
            ' implicitly, and on success it is stored as ErrorMessage, so ErrorMessage carries the
            ' procedure's result rather than an error when ErrorCode is "000".
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddNotesGeneric]", arParams)

            Me._AddNotesResponseInfo.ErrorCode = "000"
            Me._AddNotesResponseInfo.ErrorMessage = ReturnValue

        Catch err As SqlException

            ' The procedure reports known conditions by raising an error whose entire message is a
            ' code. The Select compares the whole message, so any extra text in the message falls
            ' through to Case Else.
            strmsg = err.Message

            Select Case strmsg

                Case "001"
                    Me._AddNotesResponseInfo.ErrorCode = "001"
                    ' ErrorMessage receives a resource key name rather than display text, so the
                    ' caller is expected to look up the wording.
                    Me._AddNotesResponseInfo.ErrorMessage = "OperationCancelledByUser" ' "Operation cancelled by user. The operation was cancelled by the other user."
                Case "002"
                    Me._AddNotesResponseInfo.ErrorCode = "002"
                    Me._AddNotesResponseInfo.ErrorMessage = "OperationNotpermitted" 'please check whether the operation was permited
                Case Else
                    ' Errors not raised as a known code keep the server's numeric error number,
                    ' converted into ErrorCode, and its text. For example, a constraint violation
                    ' would surface as its SQL error number.
                    Me._AddNotesResponseInfo.ErrorCode = err.Number
                    Me._AddNotesResponseInfo.ErrorMessage = err.Message


            End Select

        Catch ex As Exception
            ' "111" covers non-SQL failures inside the Try. One example is a DBNull scalar that
            ' cannot be converted to String for ReturnValue.
            Me._AddNotesResponseInfo.ErrorCode = "111"
            Me._AddNotesResponseInfo.ErrorMessage = ex.Message
        Finally
            ' Clears only the local reference to the array. It has no effect on the response or on
            ' the connection SqlHelper used.
            arParams = Nothing
        End Try


    End Function

    ''' <summary>
    ''' A Sub, so the only outcome is AddDocumentResponseInfo. It sends the document text, an
    ''' optional file name and an optional attachment to GTKT_SP_AddDocumentGeneric.
    ''' </summary>
    Public Sub AddDocument()


        Dim arParams(17) As SqlClient.SqlParameter
        Dim strmsg As String, ReturnValue As String
        arParams(0) = New SqlClient.SqlParameter("@intTicketID", SqlDbType.Int)
        arParams(0).Value = Me._AddDocumentRequestInfo.intTicketID

        arParams(1) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int) ' /*User who executes the opeation*/
        arParams(1).Value = Me._AddDocumentRequestInfo.intAttendantID
        arParams(2) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        arParams(2).Value = Me._AddDocumentRequestInfo.ntxtTextDesc
        arParams(3) = New SqlClient.SqlParameter("@nvOriginalFileName", SqlDbType.NVarChar, 500)
        ' Calling Equals on the value throws if nvOriginalFileName is Nothing, and this runs
        ' before the Try, so callers must pass "" rather than Nothing to mean no file name.
        If Me._AddDocumentRequestInfo.nvOriginalFileName.Equals(String.Empty) Then
            arParams(3).Value = Convert.DBNull
        Else
            arParams(3).Value = Me._AddDocumentRequestInfo.nvOriginalFileName
        End If
        arParams(4) = New SqlClient.SqlParameter("@binAttachment", SqlDbType.Image)
        ' An empty string means no attachment and is sent as NULL. Like the file name, the value
        ' must not be Nothing, because the check runs outside the Try.
        If Me._AddDocumentRequestInfo.binAttachment.Equals(String.Empty) Then
            arParams(4).Value = Convert.DBNull
        Else
            ' The attachment travels as base64 text and is decoded to bytes for the Image column.
            ' For example, 4 base64 characters become 3 bytes. Malformed base64 throws
            ' FormatException here, before the Try, so it reaches the caller.
            arParams(4).Value = Convert.FromBase64String(Me._AddDocumentRequestInfo.binAttachment)
        End If
        arParams(5) = New SqlClient.SqlParameter("@intStageID", SqlDbType.Int)
        arParams(5).Value = Me._AddDocumentRequestInfo.intStageID
        arParams(6) = New SqlClient.SqlParameter("@bitPayment", SqlDbType.BigInt)
        arParams(6).Value = Me._AddDocumentRequestInfo.bitPayment
        arParams(7) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' Same rule as the other actions: a reason id of 0 is sent as NULL, and any other value is
        ' sent as is.
        arParams(7).Value = IIf(Me._AddDocumentRequestInfo.intReasonID = 0, DBNull.Value, Me._AddDocumentRequestInfo.intReasonID)
        arParams(8) = New SqlClient.SqlParameter("@intSourceType", SqlDbType.Int)
        arParams(8).Value = Me._AddDocumentRequestInfo.intSourceType

        arParams(9) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int) 'just for the audit trail
        arParams(9).Value = Me._AddDocumentRequestInfo.intOperationID

        arParams(10) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        arParams(10).Value = Me._AddDocumentRequestInfo.strDescCol

        arParams(11) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arParams(11).Value = Me._AddDocumentRequestInfo.intEventDescID

        arParams(12) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arParams(12).Value = Me._AddDocumentRequestInfo.intEventTypeID

        arParams(13) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arParams(13).Value = Me._AddDocumentRequestInfo.strStatus

        arParams(14) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(14).Value = Me._AddDocumentRequestInfo.nvLocaleID
        ' The next-stage and clamp-stage values are passed unchanged, so 0 reaches the procedure
        ' as 0, not as NULL.
        arParams(15) = New SqlClient.SqlParameter("@int_ClampRemStage", SqlDbType.Int)
        arParams(15).Value = Me._AddDocumentRequestInfo.int_ClampRemStage
        arParams(16) = New SqlClient.SqlParameter("@intNextstageId", SqlDbType.Int)
        arParams(16).Value = Me._AddDocumentRequestInfo.intNextStageID

        ' Read from the request but not sent to the procedure.
        Dim strSourceTypeDesc As String = Me._AddDocumentRequestInfo.nvSourceTypeDesc


        Try

            ' Same success contract as AddNotes: ErrorCode "000" and the scalar result in
            ' ErrorMessage.
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddDocumentGeneric]", arParams)

            Me._AddDocumentResponseInfo.ErrorCode = "000"
            Me._AddDocumentResponseInfo.ErrorMessage = ReturnValue

        Catch err As SqlClient.SqlException

            strmsg = err.Message

            Select Case strmsg

                ' This procedure uses its own code numbering. Here "001" means an invalid file
                ' type and "002" means cancelled, whereas in AddNotes "001" means cancelled, so
                ' callers must interpret codes per action.
                Case "001"
                    Me._AddDocumentResponseInfo.ErrorCode = "001"
                    Me._AddDocumentResponseInfo.ErrorMessage = "WSInvalidFileTypeDoc"
                Case "002"
                    Me._AddDocumentResponseInfo.ErrorCode = "002"
                    Me._AddDocumentResponseInfo.ErrorMessage = "OperationCancelledByUser"
                Case "003"
                    Me._AddDocumentResponseInfo.ErrorCode = "003"
                    ' Code "003" means the record moved to another state while the document was
                    ' being added.
                    Me._AddDocumentResponseInfo.ErrorMessage = "WSActionMovedToAnotherState"
                Case Else
                    Me._AddDocumentResponseInfo.ErrorCode = err.Number
                    Me._AddDocumentResponseInfo.ErrorMessage = err.Message

            End Select

        Catch ex As Exception
            Me._AddDocumentResponseInfo.ErrorCode = "111"
            Me._AddDocumentResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try


    End Sub


    ''' <summary>
    ''' Assigns the ticket to another attendant through GTKT_SP_AssignGeneric. intAttendantID is the
    ''' person acting and intAttendantAssigned is the person receiving the ticket. The outcome is
    ''' read from assignObjectResponseInfo.
    ''' </summary>
    Public Function assign() As Boolean

        Dim arParams(14) As SqlClient.SqlParameter
        Dim ReturnValue As String, strmsg As String
        arParams(0) = New SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        arParams(0).Value = Me._assignObjectRequestInfo.intTicketID
        arParams(1) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        arParams(1).Value = Me._assignObjectRequestInfo.intOperationID
        arParams(2) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int) ' /*User who executes the opeation*/
        arParams(2).Value = Me._assignObjectRequestInfo.intAttendantID

        arParams(3) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        ' Unlike AddNotes, notes are passed unchanged. An empty string is sent as "", and Nothing
        ' is not turned into DBNull, so ADO.NET sends it as an unset value rather than SQL NULL.
        arParams(3).Value = Me._assignObjectRequestInfo.strNotes

        arParams(4) = New SqlClient.SqlParameter("@intUserAssignedTo", SqlDbType.Int) 'user who is assigned the object
        arParams(4).Value = Me._assignObjectRequestInfo.intAttendantAssigned
        arParams(5) = New SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        arParams(5).Value = Me._assignObjectRequestInfo.intStageID
        arParams(6) = New SqlClient.SqlParameter("@intReasonId", SqlDbType.Int)
        arParams(6).Value = IIf(Me._assignObjectRequestInfo.intReasonID = 0, DBNull.Value, Me._assignObjectRequestInfo.intReasonID)
        arParams(7) = New SqlClient.SqlParameter("@intSourceType", SqlDbType.Int)
        arParams(7).Value = Me._assignObjectRequestInfo.intSourceType
        ' bitPayment is sent as a SQL bit, so any nonzero Boolean-convertible value arrives as 1.
        arParams(8) = New SqlClient.SqlParameter("@bitPayment", SqlDbType.Bit)
        arParams(8).Value = Me._assignObjectRequestInfo.bitPayment
        arParams(9) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arParams(9).Value = Me._assignObjectRequestInfo.pintEventDescID
        arParams(10) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arParams(10).Value = Me._assignObjectRequestInfo.pintEventTypeID
        ' pstrDescCol is NText here rather than NVarChar(200) as in AddNotes, so no client-side
        ' length cut applies.
        arParams(11) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NText)
        arParams(11).Value = Me._assignObjectRequestInfo.pstrDescCol
        arParams(12) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arParams(12).Value = Me._assignObjectRequestInfo.pstrStatus
        arParams(13) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(13).Value = Me._assignObjectRequestInfo.nvLocaleID

        Try

            ' Stored procedure parameters bind by name, so the array order does not have to match
            ' the procedure's declaration order.
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AssignGeneric]", arParams)

            Me._assignObjectResponseInfo.ErrorCode = "000"
            Me._assignObjectResponseInfo.ErrorMessage = ReturnValue

        Catch err As System.Data.SqlClient.SqlException

            Dim strSourceTypeDesc As String

            strSourceTypeDesc = String.Empty

            strSourceTypeDesc = Me._assignObjectRequestInfo.nvSourceTypeDesc

            strmsg = err.Message

            Select Case strmsg

                ' Codes "001" to "003" are the procedure's three known refusal reasons. Each is
                ' returned as a resource key whose wording the caller looks up.
                Case "001"
                    Me._assignObjectResponseInfo.ErrorCode = "001"
                    Me._assignObjectResponseInfo.ErrorMessage = "WSAssinTicketError1" '    'Sorry, this object cannot be assigned to the specified attendant because it is currently in closed status. Please re-open the object before assigning it."
                Case "002"
                    Me._assignObjectResponseInfo.ErrorCode = "002"
                    Me._assignObjectResponseInfo.ErrorMessage = "WSAssinTicketError2" '    'Sorry, this object cannot be assigned to the specified attendant because it is in {0} status. Assinging objects to attendants is only allowed in Pending, Appealed, Scofflaw, Abandoned or Redemption Nonclosed status.
                Case "003"
                    Me._assignObjectResponseInfo.ErrorCode = "003"
                    Me._assignObjectResponseInfo.ErrorMessage = "WSAssinTicketError3" '    'This record cannot be assigned to {0} because this attendant does not have access to this stage. "administrator to correct this situation."
                Case Else
                    ' Any other SQL error keeps the server's error number and message, as in the
                    ' other actions.
                    Me._assignObjectResponseInfo.ErrorCode = err.Number
                    Me._assignObjectResponseInfo.ErrorMessage = err.Message

            End Select

        Catch ex As Exception
            Me._assignObjectResponseInfo.ErrorCode = "111"
            Me._assignObjectResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Mirror of assign without an assignee parameter. It calls GTKT_SP_UnassignGeneric and writes
    ''' to UnassignObjectResponseInfo.
    ''' </summary>
    Public Function Unassign() As Boolean

        Dim arParams(13) As SqlClient.SqlParameter
        Dim ReturnValue As String, strmsg As String
        arParams(0) = New SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        arParams(0).Value = Me._UnassignObjectRequestInfo.intTicketID
        arParams(1) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        arParams(1).Value = Me._UnassignObjectRequestInfo.intOperationID
        arParams(2) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int) ' /*User who executes the opeation*/
        arParams(2).Value = Me._UnassignObjectRequestInfo.intAttendantID
        arParams(3) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        arParams(3).Value = Me._UnassignObjectRequestInfo.strNotes
        arParams(4) = New SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        arParams(4).Value = Me._UnassignObjectRequestInfo.intStageID
        arParams(5) = New SqlClient.SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason id of 0 is sent as NULL, the same rule as assign.
        arParams(5).Value = IIf(Me._UnassignObjectRequestInfo.intReasonID = 0, DBNull.Value, Me._UnassignObjectRequestInfo.intReasonID)
        arParams(6) = New SqlClient.SqlParameter("@intSourceType", SqlDbType.Int)
        arParams(6).Value = Me._UnassignObjectRequestInfo.intSourceType
        arParams(7) = New SqlClient.SqlParameter("@bitPayment", SqlDbType.Bit)
        arParams(7).Value = Me._UnassignObjectRequestInfo.bitPayment
        arParams(8) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arParams(8).Value = Me._UnassignObjectRequestInfo.pintEventDescID
        arParams(9) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arParams(9).Value = Me._UnassignObjectRequestInfo.pintEventTypeID
        arParams(10) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NText)
        arParams(10).Value = Me._UnassignObjectRequestInfo.pstrDescCol
        arParams(11) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arParams(11).Value = Me._UnassignObjectRequestInfo.pstrStatus
        arParams(12) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(12).Value = Me._UnassignObjectRequestInfo.nvLocaleID

        Try

            ' On success ErrorMessage holds the scalar result, not an error text.
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UnassignGeneric]", arParams)

            Me._UnassignObjectResponseInfo.ErrorCode = "000"
            Me._UnassignObjectResponseInfo.ErrorMessage = ReturnValue

        Catch err As System.Data.SqlClient.SqlException

            Dim strSourceTypeDesc As String

            strSourceTypeDesc = String.Empty

            strSourceTypeDesc = Me._UnassignObjectRequestInfo.nvSourceTypeDesc

            strmsg = err.Message

            Select Case strmsg

                ' Codes "001" and "002" reuse the assign resource keys, while "003" has its own
                ' key, so shared wording between the two actions comes only from the first two
                ' codes.
                Case "001"
                    Me._UnassignObjectResponseInfo.ErrorCode = "001"
                    Me._UnassignObjectResponseInfo.ErrorMessage = "WSAssinTicketError1" '                        'Sorry, this object cannot be ummassigned to the specified attendant because it is currently in closed status. Please re-open the object before ummassigning it."
                Case "002"
                    Me._UnassignObjectResponseInfo.ErrorCode = "002"
                    Me._UnassignObjectResponseInfo.ErrorMessage = "WSAssinTicketError2" '                    'Sorry, this object cannot be ummassigned to the specified attendant because it is in {0} status. Unassigning objects to attendants is only allowed in Pending, Appealed, Scofflaw, Abandoned or Redemption Nonclosed status.
                Case "003"
                    Me._UnassignObjectResponseInfo.ErrorCode = "003"
                    Me._UnassignObjectResponseInfo.ErrorMessage = "WSUnAssignError" '                    'This record cannot be ummassigned because this attendant does not have access to this stage. "administrator to correct this situation."
                Case Else
                    Me._UnassignObjectResponseInfo.ErrorCode = err.Number
                    Me._UnassignObjectResponseInfo.ErrorMessage = err.Message

            End Select

        Catch ex As Exception
            Me._UnassignObjectResponseInfo.ErrorCode = "111"
            Me._UnassignObjectResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Records a phone call or visit through GTKT_SP_RecordPhoneCallVisitGeneric. It maps 24
    ''' values, including seven separate behaviour flags and an optional assignee, and reports only
    ''' through RecordPhoneCallVisitResponseInfo.
    ''' </summary>
    Public Sub RecordPhoneCallVisit()
        Dim arParams(24) As SqlClient.SqlParameter

        Dim strSourceTypeDesc As String
        Dim ReturnValue As String, strmsg As String
        strSourceTypeDesc = String.Empty

        arParams(0) = New SqlClient.SqlParameter("@intTicketID", SqlDbType.Int)
        arParams(0).Value = Me._RecordPhoneCallVisitRequestInfo.intTicketID
        arParams(1) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int)
        ' /*User who executes the opeation*/
        arParams(1).Value = Me._RecordPhoneCallVisitRequestInfo.intAttendantID

        arParams(2) = New SqlClient.SqlParameter("@intStageID", SqlDbType.Int)
        arParams(2).Value = Me._RecordPhoneCallVisitRequestInfo.intStageID

        arParams(3) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' A reason id of 0 is sent as NULL, and any other value is sent as is.
        arParams(3).Value = IIf(Me._RecordPhoneCallVisitRequestInfo.intReasonID = 0, DBNull.Value, Me._RecordPhoneCallVisitRequestInfo.intReasonID)

        arParams(4) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        arParams(4).Value = Me._RecordPhoneCallVisitRequestInfo.strNotes

        ' A caller or visitor name longer than 100 characters is cut to the parameter size before
        ' sending.
        arParams(5) = New SqlClient.SqlParameter("@strCallerVisitorName", SqlDbType.NVarChar, 100)
        arParams(5).Value = Me._RecordPhoneCallVisitRequestInfo.strCallerVisitorName

        ' The call-or-visit kind is a free string limited to 15 characters. Its allowed values are
        ' decided by the procedure.
        arParams(6) = New SqlClient.SqlParameter("@strPhoneCallorVisit", SqlDbType.NVarChar, 15)
        arParams(6).Value = Me._RecordPhoneCallVisitRequestInfo.strPhoneCallorVisit
        arParams(7) = New SqlClient.SqlParameter("@strAddress", SqlDbType.NVarChar, 120)
        arParams(7).Value = Me._RecordPhoneCallVisitRequestInfo.strAddress
        ' Each behaviour is its own bit, and the code does not enforce exclusivity, so several
        ' flags can be true together, for example Agitated and Abusive.
        arParams(8) = New SqlClient.SqlParameter("@bitbehaviorNormal", SqlDbType.Bit)
        arParams(8).Value = Me._RecordPhoneCallVisitRequestInfo.bitbehaviorNormal
        arParams(9) = New SqlClient.SqlParameter("@bitbehaviorAgitated", SqlDbType.Bit)
        arParams(9).Value = Me._RecordPhoneCallVisitRequestInfo.bitbehaviorAgitated
        arParams(10) = New SqlClient.SqlParameter("@bitbehaviorDisrespectful", SqlDbType.Bit)
        arParams(10).Value = Me._RecordPhoneCallVisitRequestInfo.bitbehaviorDisrespectful
        arParams(11) = New SqlClient.SqlParameter("@bitbehaviorRacist", SqlDbType.Bit)
        arParams(11).Value = Me._RecordPhoneCallVisitRequestInfo.bitbehaviorRacist
        arParams(12) = New SqlClient.SqlParameter("@bitbehaviorAbusive", SqlDbType.Bit)
        arParams(12).Value = Me._RecordPhoneCallVisitRequestInfo.bitbehaviorAbusive
        arParams(13) = New SqlClient.SqlParameter("@bitbehaviorThreatening", SqlDbType.Bit)
        arParams(13).Value = Me._RecordPhoneCallVisitRequestInfo.bitbehaviorThreatening
        arParams(14) = New SqlClient.SqlParameter("@bitbehaviorViolent", SqlDbType.Bit)
        arParams(14).Value = Me._RecordPhoneCallVisitRequestInfo.bitbehaviorViolent
        arParams(15) = New SqlClient.SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' An assignee of 0 means the record is not assigned to anyone and is sent as NULL. For
        ' example, 0 is sent as NULL and 45 is sent as 45.
        arParams(15).Value = IIf(Me._RecordPhoneCallVisitRequestInfo.intUserAssignedTo = 0, DBNull.Value, Me._RecordPhoneCallVisitRequestInfo.intUserAssignedTo)
        arParams(16) = New SqlClient.SqlParameter("@intSourceType", SqlDbType.Int)
        arParams(16).Value = Me._RecordPhoneCallVisitRequestInfo.intSourceType
        arParams(17) = New SqlClient.SqlParameter("@bitPayment", SqlDbType.Bit)
        arParams(17).Value = Me._RecordPhoneCallVisitRequestInfo.bitPayment
        ' No size is given, so SqlClient takes the size from the value and no 200-character cap
        ' applies here, unlike AddNotes.
        arParams(18) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NVarChar)
        arParams(18).Value = Me._RecordPhoneCallVisitRequestInfo.pstrDescCol
        arParams(19) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arParams(19).Value = Me._RecordPhoneCallVisitRequestInfo.pintEventDescID
        arParams(20) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arParams(20).Value = Me._RecordPhoneCallVisitRequestInfo.pintEventTypeID
        arParams(21) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        arParams(21).Value = Me._RecordPhoneCallVisitRequestInfo.intOperationID
        ' pstrStatus also has no size here, whereas the other actions fix it at 50 characters.
        arParams(22) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar)
        arParams(22).Value = Me._RecordPhoneCallVisitRequestInfo.pstrStatus
        arParams(23) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(23).Value = Me._RecordPhoneCallVisitRequestInfo.nvLocaleID


        strSourceTypeDesc = Me._RecordPhoneCallVisitRequestInfo.nvSourceTypeDesc


        Try

            ' Same success contract as the other actions: ErrorCode "000" and the scalar result in
            ' ErrorMessage.
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RecordPhoneCallVisitGeneric]", arParams)

            Me._RecordPhoneCallVisitResponseInfo.ErrorCode = "000"
            Me._RecordPhoneCallVisitResponseInfo.ErrorMessage = ReturnValue

        Catch err As System.Data.SqlClient.SqlException

            strmsg = err.Message
            Select Case strmsg
                ' This action shifts the codes. A raised "001" is reported as ErrorCode "002" and
                ' a raised "002" as "003", so the response code is not the raw procedure code.
                Case "001" 'sp returned msg 1
                    Me._RecordPhoneCallVisitResponseInfo.ErrorCode = "002"
                    Me._RecordPhoneCallVisitResponseInfo.ErrorMessage = "WSCancelledbyAnotherUser" ' "Sorry, this object was cancelled by another user during your operation."
                Case "002" 'sp returned msg 2
                    Me._RecordPhoneCallVisitResponseInfo.ErrorCode = "003"
                    Me._RecordPhoneCallVisitResponseInfo.ErrorMessage = "WSActionNotPermitted" '   "Sorry, this action is no longer permitted for the object."
                Case Else
                    Me._RecordPhoneCallVisitResponseInfo.ErrorCode = err.Number
                    Me._RecordPhoneCallVisitResponseInfo.ErrorMessage = err.Message

            End Select

        Catch ex As Exception
            Me._RecordPhoneCallVisitResponseInfo.ErrorCode = "111"
            Me._RecordPhoneCallVisitResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Sends changed payment dates to GTKT_SP_ModifyPaymentDateGeneric. It returns True whatever
    ''' happens, so success must be read from modifyPaymentDateResponseInfo.ErrorCode.
    ''' </summary>
    Public Function ModifyPaymentDates() As Boolean

        Dim arParams(13) As SqlClient.SqlParameter
        Dim strmsg As String
        Dim ReturnValue As String
        arParams(0) = New SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        arParams(0).Value = Me._modifyPaymentDateRequestInfo.intTicketID

        arParams(1) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int) ' /*User who executes the opeation*/
        arParams(1).Value = Me._modifyPaymentDateRequestInfo.intAttendantID
        arParams(2) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        ' Empty or Nothing notes become NULL, the same rule as AddNotes.
        If String.IsNullOrEmpty(Me._modifyPaymentDateRequestInfo.strNotes) Then
            arParams(2).Value = DBNull.Value
        Else
            arParams(2).Value = Me._modifyPaymentDateRequestInfo.strNotes
        End If
        '/// Add Modified Dates Also
        arParams(3) = New SqlClient.SqlParameter("@strModifiedDates", SqlDbType.NVarChar, 4000)
        ' All changed dates travel as one string of up to 4000 characters. An empty string or
        ' Nothing is sent as NULL, and the procedure decides how to parse the string.
        If String.IsNullOrEmpty(Me._modifyPaymentDateRequestInfo.strModifiedDates) Then
            arParams(3).Value = DBNull.Value
        Else
            arParams(3).Value = Me._modifyPaymentDateRequestInfo.strModifiedDates
        End If

        arParams(4) = New SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        arParams(4).Value = Me._modifyPaymentDateRequestInfo.intStageID
        arParams(5) = New SqlClient.SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason id of 0 is sent as NULL.
        arParams(5).Value = IIf(Me._modifyPaymentDateRequestInfo.intReasonID = 0, DBNull.Value, Me._modifyPaymentDateRequestInfo.intReasonID)
        arParams(6) = New SqlClient.SqlParameter("@intSourceType", SqlDbType.Int)
        arParams(6).Value = Me._modifyPaymentDateRequestInfo.intSourceType

        arParams(7) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        arParams(7).Value = Me._modifyPaymentDateRequestInfo.strDescCol

        arParams(8) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arParams(8).Value = Me._modifyPaymentDateRequestInfo.intEventDescID

        arParams(9) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arParams(9).Value = Me._modifyPaymentDateRequestInfo.intEventTypeID

        arParams(10) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        arParams(10).Value = Me._modifyPaymentDateRequestInfo.intOperationID

        arParams(11) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arParams(11).Value = Me._modifyPaymentDateRequestInfo.strStatus

        arParams(12) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(12).Value = Me._modifyPaymentDateRequestInfo.nvLocaleID

        Dim strSourceTypeDesc As String = Me._modifyPaymentDateRequestInfo.nvSourceTypeDesc


        Try

            ' The scalar result becomes ErrorMessage on success, with ErrorCode "000".
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ModifyPaymentDateGeneric]", arParams)

            Me._modifyPaymentDateResponseInfo.ErrorCode = "000"
            Me._modifyPaymentDateResponseInfo.ErrorMessage = ReturnValue

        Catch err As SqlException

            strmsg = err.Message

            Select Case strmsg

                ' Uses the same code meanings as AddNotes: "001" for cancelled and "002" for not
                ' permitted.
                Case "001"
                    Me._modifyPaymentDateResponseInfo.ErrorCode = "001"
                    Me._modifyPaymentDateResponseInfo.ErrorMessage = "OperationCancelledByUser" ' "Operation cancelled by user. The operation was cancelled by the other user."
                Case "002"
                    Me._modifyPaymentDateResponseInfo.ErrorCode = "002"
                    Me._modifyPaymentDateResponseInfo.ErrorMessage = "OperationNotpermitted" 'please check whether the operation was permited
                Case Else
                    ' Unrecognised SQL errors keep the server's error number and message.
                    Me._modifyPaymentDateResponseInfo.ErrorCode = err.Number
                    Me._modifyPaymentDateResponseInfo.ErrorMessage = err.Message


            End Select

        Catch ex As Exception
            Me._modifyPaymentDateResponseInfo.ErrorCode = "111"
            Me._modifyPaymentDateResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try

        ' Reached on every path, including after an error was recorded, so the return value does
        ' not signal success.
        Return True
    End Function

    ''' <summary>
    ''' Asks GTKT_SP_UndoLastAction to reverse a recorded action identified by source type, object
    ''' id and undo record id. It returns True on every path, so the response object is the only
    ''' place to check the outcome.
    ''' </summary>
    Public Function UndoLastAction() As Boolean

        Dim ReturnValue As String = String.Empty
        Dim arParams(6) As SqlClient.SqlParameter
        Dim strmsg As String

        '@int_SourceTypeId
        arParams(0) = New SqlClient.SqlParameter("@int_SourceTypeId", SqlDbType.Int)
        ' Identifies the record by source type and object id rather than by ticket id as the other
        ' actions do.
        arParams(0).Value = Me._undoLastActionRequestInfo.intSourceTypeID
        '@int_ObjectId
        arParams(1) = New SqlClient.SqlParameter("@int_ObjectId", SqlDbType.Int)
        arParams(1).Value = Me._undoLastActionRequestInfo.intObjectID

        '@int_UndoRecordID
        arParams(2) = New SqlClient.SqlParameter("@int_UndoRecordID", SqlDbType.Int)
        arParams(2).Value = Me._undoLastActionRequestInfo.int_UndoRecordID

        '@int_AttendantID
        arParams(3) = New SqlClient.SqlParameter("@int_AttendantID", SqlDbType.Int)
        arParams(3).Value = Me._undoLastActionRequestInfo.intAttendantID

        '@nv_Notes
        arParams(4) = New SqlClient.SqlParameter("@nv_Notes", SqlDbType.NVarChar, 4000)
        ' Only Nothing becomes NULL here. An empty string is sent as "", unlike AddNotes, where ""
        ' also becomes NULL.
        If IsNothing(Me._undoLastActionRequestInfo.strNotes) Then
            arParams(4).Value = DBNull.Value
        Else
            arParams(4).Value = Me._undoLastActionRequestInfo.strNotes
        End If
        '@intReasonID
        arParams(5) = New SqlClient.SqlParameter("@intReasonID", SqlDbType.Int)
        ' A null check rather than a zero check, so a reason id of 0 is sent as 0, not as NULL as
        ' in the other actions.
        If IsNothing(Me._undoLastActionRequestInfo.intReasonID) Then
            arParams(5).Value = DBNull.Value
        Else
            arParams(5).Value = Me._undoLastActionRequestInfo.intReasonID
        End If

        arParams(6) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(6).Value = Me._undoLastActionRequestInfo.nvLocaleID

        Try

            ' With seven parameters, the array is fully filled for this call.
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_UndoLastAction]", arParams)

            Me._undoLastActionResponseInfo.ErrorCode = "000"
            Me._undoLastActionResponseInfo.ErrorMessage = ReturnValue

            ' Returning inside the Try still runs the Finally before the caller resumes.
            Return True

        Catch err As SqlClient.SqlException
            strmsg = err.Message
            Select Case strmsg

                Case "001"
                    Me._undoLastActionResponseInfo.ErrorCode = "001"
                    Me._undoLastActionResponseInfo.ErrorMessage = "OperationCancelledByUser"

                Case "002"
                    Me._undoLastActionResponseInfo.ErrorCode = "002"
                    ' Code "002" maps to the key NoSPNameConfigured, and code "003" maps to
                    ' UnknownErrorRaised.
                    Me._undoLastActionResponseInfo.ErrorMessage = "NoSPNameConfigured"

                Case "003"
                    Me._undoLastActionResponseInfo.ErrorCode = "003"
                    Me._undoLastActionResponseInfo.ErrorMessage = "UnknownErrorRaised"


                Case Else
                    ' Unlike the other actions, unknown SQL errors are reported as "111" rather
                    ' than the server error number, so a SQL failure and a non-SQL failure share
                    ' the same code here.
                    Me._undoLastActionResponseInfo.ErrorCode = "111"
                    Me._undoLastActionResponseInfo.ErrorMessage = err.Message

            End Select

        Catch ex As Exception
            Me._undoLastActionResponseInfo.ErrorCode = "111"
            Me._undoLastActionResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Moves an object to another stage through GTKT_SP_MoveToOtherStage. It returns True
    ''' regardless, and the outcome is read from moveToOtherStageResponseInfo.
    ''' </summary>
    Public Function MoveToOtherStage() As Boolean

        Dim arParams(12) As SqlClient.SqlParameter
        Dim ReturnValue As String = String.Empty, strmsg As String
        ' The object id is sent as BigInt, whereas the ticket-based actions send an Int ticket id.
        arParams(0) = New SqlClient.SqlParameter("@intObjectID", SqlDbType.BigInt)
        arParams(0).Value = Me._moveToOtherStageRequestInfo.intObjectID
        arParams(1) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int) ' /*User who executes the opeation*/
        arParams(1).Value = Me._moveToOtherStageRequestInfo.intAttendantID

        arParams(2) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        ' Empty or Nothing notes become NULL, the same rule as AddNotes.
        If String.IsNullOrEmpty(Me._moveToOtherStageRequestInfo.strNotes) Then
            arParams(2).Value = DBNull.Value
        Else
            arParams(2).Value = Me._moveToOtherStageRequestInfo.strNotes
        End If
        ' Locale sits early in the array. This is harmless because stored procedure parameters
        ' bind by name, not position.
        arParams(3) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(3).Value = Me._moveToOtherStageRequestInfo.nvLocaleID

        arParams(4) = New SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        arParams(4).Value = Me._moveToOtherStageRequestInfo.intStageID
        arParams(5) = New SqlClient.SqlParameter("@intReasonId", SqlDbType.Int)
        ' A reason id of 0 is sent as NULL.
        arParams(5).Value = IIf(Me._moveToOtherStageRequestInfo.intReasonID = 0, DBNull.Value, Me._moveToOtherStageRequestInfo.intReasonID)
        arParams(6) = New SqlClient.SqlParameter("@intSourceType", SqlDbType.Int)
        arParams(6).Value = Me._moveToOtherStageRequestInfo.intSourceType

        arParams(7) = New SqlClient.SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 200)
        arParams(7).Value = Me._moveToOtherStageRequestInfo.strDescCol

        arParams(8) = New SqlClient.SqlParameter("@pintEventDescID", SqlDbType.Int)
        arParams(8).Value = Me._moveToOtherStageRequestInfo.intEventDescID

        arParams(9) = New SqlClient.SqlParameter("@pintEventTypeID", SqlDbType.Int)
        arParams(9).Value = Me._moveToOtherStageRequestInfo.intEventTypeID

        arParams(10) = New SqlClient.SqlParameter("@intOperationID", SqlDbType.Int)
        arParams(10).Value = Me._moveToOtherStageRequestInfo.intOperationID

        arParams(11) = New SqlClient.SqlParameter("@pstrStatus", SqlDbType.NVarChar, 50)
        arParams(11).Value = Me._moveToOtherStageRequestInfo.strStatus

        Try

            ' On success, ErrorCode is "000" and the scalar result becomes ErrorMessage.
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MoveToOtherStage]", arParams)

            Me._moveToOtherStageResponseInfo.ErrorCode = "000"
            Me._moveToOtherStageResponseInfo.ErrorMessage = ReturnValue

        Catch err As SqlException

            strmsg = err.Message

            Select Case strmsg

                ' Uses the same code meanings as AddNotes: "001" for cancelled and "002" for not
                ' permitted.
                Case "001"
                    Me._moveToOtherStageResponseInfo.ErrorCode = "001"
                    Me._moveToOtherStageResponseInfo.ErrorMessage = "OperationCancelledByUser" ' "Operation cancelled by user. The operation was cancelled by the other user."
                Case "002"
                    Me._moveToOtherStageResponseInfo.ErrorCode = "002"
                    Me._moveToOtherStageResponseInfo.ErrorMessage = "OperationNotpermitted" 'please check whether the operation was permited
                Case Else
                    Me._moveToOtherStageResponseInfo.ErrorCode = err.Number
                    Me._moveToOtherStageResponseInfo.ErrorMessage = err.Message


            End Select

        Catch ex As Exception
            Me._moveToOtherStageResponseInfo.ErrorCode = "111"
            Me._moveToOtherStageResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try
        ' Reached on every path, including after an error was recorded.
        Return True
    End Function

    ''' <summary>
    ''' Records a court result for a ticket through GTKT_SP_CourtResult, sending the ticket,
    ''' attendant, notes, result id and locale. The outcome is read from
    ''' CourtResultObjectResponseInfo.
    ''' </summary>
    Public Function CourtResult() As Boolean

        Dim arParams(13) As SqlClient.SqlParameter
        Dim ReturnValue As String, strmsg As String
        arParams(0) = New SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        arParams(0).Value = Me._CourtResultObjectRequestInfo.intTicketID

        arParams(2) = New SqlClient.SqlParameter("@intAttendantID", SqlDbType.Int) ' /*User who executes the opeation*/
        arParams(2).Value = Me._CourtResultObjectRequestInfo.intAttendantID
        arParams(3) = New SqlClient.SqlParameter("@strNotes", SqlDbType.NText)
        ' Notes are passed unchanged, so an empty string is sent as "" rather than NULL.
        arParams(3).Value = Me._CourtResultObjectRequestInfo.strNotes
        arParams(5) = New SqlClient.SqlParameter("@intResultID", SqlDbType.Int)
        ' The result id is sent as given, so 0 is not turned into NULL here.
        arParams(5).Value = Me._CourtResultObjectRequestInfo.intResultID
        arParams(12) = New SqlClient.SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        arParams(12).Value = Me._CourtResultObjectRequestInfo.nvLocaleID

        Try

            ' Same success contract as the other actions: ErrorCode "000" and the scalar result in
            ' ErrorMessage.
            ReturnValue = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_CourtResult]", arParams)

            Me._CourtResultObjectResponseInfo.ErrorCode = "000"
            Me._CourtResultObjectResponseInfo.ErrorMessage = ReturnValue

        Catch err As System.Data.SqlClient.SqlException

            Dim strSourceTypeDesc As String

            strSourceTypeDesc = String.Empty

            strSourceTypeDesc = Me._CourtResultObjectRequestInfo.nvSourceTypeDesc

            strmsg = err.Message

            Select Case strmsg

                ' Codes "001" to "003" each map to a court-result resource key for the caller to
                ' look up.
                Case "001"
                    Me._CourtResultObjectResponseInfo.ErrorCode = "001"
                    Me._CourtResultObjectResponseInfo.ErrorMessage = "WSCourtResultError1"
                Case "002"
                    Me._CourtResultObjectResponseInfo.ErrorCode = "002"
                    Me._CourtResultObjectResponseInfo.ErrorMessage = "WSCourtResultError2"
                Case "003"
                    Me._CourtResultObjectResponseInfo.ErrorCode = "003"
                    Me._CourtResultObjectResponseInfo.ErrorMessage = "WSCourtResultError"
                Case Else
                    ' Unrecognised SQL errors keep the server's error number and message.
                    Me._CourtResultObjectResponseInfo.ErrorCode = err.Number
                    Me._CourtResultObjectResponseInfo.ErrorMessage = err.Message

            End Select

        Catch ex As Exception
            Me._CourtResultObjectResponseInfo.ErrorCode = "111"
            Me._CourtResultObjectResponseInfo.ErrorMessage = ex.Message
        Finally
            arParams = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Set once Dispose has run, so repeated calls do nothing new.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No managed or unmanaged cleanup is performed. The method only records that disposal
        ' happened, so using the object after Dispose still works.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this instance. The class declares no
        ' Finalize of its own.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
