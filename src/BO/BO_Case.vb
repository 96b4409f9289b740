Imports System.Data.SqlClient
Namespace BO
    ''' <summary>
    ''' BO_Case holds one request and one response object per instance. Callers set
    ''' ConfigurableCaseRequestInfo first, then call ConfigurableCase or
    ''' validateEventDetailsByObjectId, then read ConfigurableCaseResponseInfo, which either method
    ''' fills.
    ''' </summary>
    Public Class BO_Case
        Implements IDisposable

        ''' <summary>
        ''' Both backing fields start as new instances, so the getters return an object even if the
        ''' caller never assigns one. The response's ErrorCode and ErrorMessage stay Nothing until a
        ''' method runs.
        ''' </summary>
        Private _ConfigurableCaseRequestInfo As New ConfigurableCaseRequestInfo
        Private _ConfigurableCaseResponseInfo As New ConfigurableCaseResponseInfo
        Public Sub New()
            MyBase.New()
        End Sub
        Property ConfigurableCaseResponseInfo As ConfigurableCaseResponseInfo
            Get
                Return _ConfigurableCaseResponseInfo
            End Get
            Set(ByVal value As ConfigurableCaseResponseInfo)
                _ConfigurableCaseResponseInfo = value
            End Set
        End Property
        Property ConfigurableCaseRequestInfo As ConfigurableCaseRequestInfo
            Get
                Return _ConfigurableCaseRequestInfo
            End Get
            Set(ByVal value As ConfigurableCaseRequestInfo)
                _ConfigurableCaseRequestInfo = value
            End Set
        End Property

        Public Sub ConfigurableCase()
            ' The bound 19 gives 20 slots, indices 0 through 19, one per stored-procedure
            ' parameter. Adding a parameter means raising this bound as well.
            Dim sqlParams(19) As SqlParameter

            sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParams(0).Value = _ConfigurableCaseRequestInfo.intAttendantId

            sqlParams(1) = New SqlParameter("@int_TicketID", SqlDbType.BigInt)
            ' The request holds the ticket as an Integer. It is sent as BigInt, which widens the
            ' value without changing it.
            sqlParams(1).Value = _ConfigurableCaseRequestInfo.intTicketID

            sqlParams(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
            ' Zero is read as "no assignee" and sent as NULL. For example, 0 becomes NULL and 42
            ' is sent as 42.
            sqlParams(2).Value = IIf(_ConfigurableCaseRequestInfo.intUserAssignedTo = 0, DBNull.Value, _ConfigurableCaseRequestInfo.intUserAssignedTo)

            sqlParams(3) = New SqlParameter("@intStageId", SqlDbType.Int)
            sqlParams(3).Value = _ConfigurableCaseRequestInfo.intStageID

            sqlParams(4) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            sqlParams(4).Value = _ConfigurableCaseRequestInfo.dtEventDateTime

            sqlParams(5) = New SqlParameter("@strNotes", SqlDbType.NText)
            sqlParams(5).Value = _ConfigurableCaseRequestInfo.strNotes

            sqlParams(6) = New SqlParameter("@intReasonId", SqlDbType.Int)
            ' The same zero-means-NULL rule applies to the reason ID.
            sqlParams(6).Value = IIf(_ConfigurableCaseRequestInfo.intReasonID = 0, Convert.DBNull, _ConfigurableCaseRequestInfo.intReasonID)

            sqlParams(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
            sqlParams(7).Value = _ConfigurableCaseRequestInfo.nvStatus

            sqlParams(8) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
            sqlParams(8).Value = _ConfigurableCaseRequestInfo.nvDesc

            sqlParams(9) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
            sqlParams(9).Value = _ConfigurableCaseRequestInfo.intEventTypeID

            sqlParams(10) = New SqlParameter("@intEventDescID", SqlDbType.Int)
            sqlParams(10).Value = _ConfigurableCaseRequestInfo.intEventDescID

            sqlParams(11) = New SqlParameter("@intNextStageID", SqlDbType.Int)
            sqlParams(11).Value = _ConfigurableCaseRequestInfo.intNextStageID

            sqlParams(12) = New SqlParameter("@bitSaveStageID", SqlDbType.Bit)
            sqlParams(12).Value = _ConfigurableCaseRequestInfo.bitSaveStageID

            sqlParams(13) = New SqlParameter("@intOperationID", SqlDbType.Int)
            sqlParams(13).Value = _ConfigurableCaseRequestInfo.intOperationId

            sqlParams(14) = New SqlParameter("@bitPayment", SqlDbType.Bit)
            sqlParams(14).Value = _ConfigurableCaseRequestInfo.bitPayment

            sqlParams(15) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 10)
            sqlParams(15).Value = _ConfigurableCaseRequestInfo.nvLocaleID

            sqlParams(16) = New SqlParameter("@nvCaseNumber", SqlDbType.NVarChar, 50)
            sqlParams(16).Value = _ConfigurableCaseRequestInfo.nvCaseNumber

            sqlParams(17) = New SqlParameter("@dtCaseDate", SqlDbType.DateTime)
            ' nvCaseDate is nullable. An absent or unset date is sent as NULL rather than
            ' DateTime's minimum value.
            sqlParams(17).Value = IIf(_ConfigurableCaseRequestInfo.nvCaseDate.HasValue, _ConfigurableCaseRequestInfo.nvCaseDate, DBNull.Value)

            sqlParams(18) = New SqlParameter("@intCaseTypeID", SqlDbType.Int)
            sqlParams(18).Value = _ConfigurableCaseRequestInfo.intCaseTypeID

            sqlParams(19) = New SqlParameter("@intContactID", SqlDbType.Int)
            ' Unlike the equality-to-zero tests above, any contact ID that is not positive,
            ' negatives included, is sent as NULL.
            If _ConfigurableCaseRequestInfo.intContactID > 0 Then
                sqlParams(19).Value = _ConfigurableCaseRequestInfo.intContactID
            Else
                sqlParams(19).Value = DBNull.Value
            End If

            Try
                ' Success is reported as ErrorCode "000". The procedure's scalar result is carried
                ' back in ErrorMessage. Only SqlException is handled here, so any other exception
                ' propagates to the caller.
                Dim result As String = DAL.SqlHelper.ExecuteScalar(BO_Common.strConnStr, Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_ConfigurableCase]", sqlParams)
                Me.ConfigurableCaseResponseInfo.ErrorCode = "000"
                Me.ConfigurableCaseResponseInfo.ErrorMessage = result
            Catch ex As SqlException
                ' The procedure signals errors through the message text. Only "002" may carry a
                ' detail after a pipe, for example "002|Some text" gives code "002" with message
                ' "Some text". The codes "001" and "100" are matched only when they form the whole
                ' message.
                Dim strError() As String = ex.Message.Split(CChar("|"))
                Dim strErrorCode As String
                If strError(0) = "002" Then
                    strErrorCode = "002"
                Else
                    strErrorCode = ex.Message
                End If
                Select Case strErrorCode
                    Case "001"
                        _ConfigurableCaseResponseInfo.ErrorCode = "001"
                        _ConfigurableCaseResponseInfo.ErrorMessage = "ActionNotPermitted"
                    Case "100"
                        _ConfigurableCaseResponseInfo.ErrorCode = "100"
                        _ConfigurableCaseResponseInfo.ErrorMessage = "WSPCNMovedToAnotherStage"
                    Case "002"
                        _ConfigurableCaseResponseInfo.ErrorCode = "002"
                        _ConfigurableCaseResponseInfo.ErrorMessage = strError(1)
                    Case Else
                        ' Any unrecognised SQL error passes through the server's error number as
                        ' text, together with the raw message.
                        _ConfigurableCaseResponseInfo.ErrorCode = ex.Number
                        _ConfigurableCaseResponseInfo.ErrorMessage = ex.Message
                End Select
            Finally
                sqlParams = Nothing
            End Try
        End Sub
        ''' <summary>
        ''' The lock is Shared, so every BO_Case in the process runs validateEventDetailsByObjectId
        ''' one call at a time. This keeps the existence check and the following ConfigurableCase
        ''' call from interleaving between concurrent requests in this process.
        ''' </summary>
        Private Shared _AppealAddLock As New Object
        ''' <summary>
        ''' intSourceTypeID is a String bound to an Int parameter, so it must hold numeric text. The
        ''' default "0" is what the web service passes.
        ''' </summary>
        Public Sub validateEventDetailsByObjectId(Optional ByVal intSourceTypeID As String = "0")
            SyncLock _AppealAddLock
                Dim sqlParams(2) As SqlParameter

                sqlParams(0) = New SqlParameter("@intObjectId", SqlDbType.Int)
                sqlParams(0).Value = _ConfigurableCaseRequestInfo.intTicketID
                sqlParams(1) = New SqlParameter("@intSourceTypeID", SqlDbType.Int)
                sqlParams(1).Value = intSourceTypeID
                sqlParams(2) = New SqlParameter("@nvOperation", SqlDbType.NVarChar)
                sqlParams(2).Value = "getEventDetailsByEventDescID"

                Dim dtValidateEventDetails As DataTable = Nothing
                ' Only the first result table is examined. Any row makes the call fail with
                ' "003"/"ValidateAppeal" and ConfigurableCase is skipped. An empty table lets
                ' ConfigurableCase run while the lock is still held.
                dtValidateEventDetails = DAL.SqlHelper.ExecuteDataset(BO_Common.strConnStr, Data.CommandType.StoredProcedure, "[dbo].[GTKT_SP_ValidateEventDetails]", sqlParams).Tables(0)

                sqlParams = Nothing
                If dtValidateEventDetails.Rows.Count > 0 Then
                    _ConfigurableCaseResponseInfo.ErrorCode = "003"
                    _ConfigurableCaseResponseInfo.ErrorMessage = "ValidateAppeal"
                Else
                    ConfigurableCase()
                End If
            End SyncLock
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean = False ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)

            ' Disposal only records the flag. None of the instance fields wraps a connection or
            ' handle.
            Me.disposedValue = True

        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
