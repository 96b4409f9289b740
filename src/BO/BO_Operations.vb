Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
    Public Class BO_Operations
        Implements IDisposable
        Dim _intAttendantId As Int32
        Public Property intAttendantId() As Int32
            Get
                Return _intAttendantId
            End Get
            Set(ByVal Value As Int32)
                _intAttendantId = Value
            End Set
        End Property

        Dim _intTicketId As Int32
        Public Property intTicketId() As Int32
            Get
                Return _intTicketId
            End Get
            Set(ByVal Value As Int32)
                _intTicketId = Value
            End Set
        End Property

        Public Function getOperationListByGroupIdByTicketId(ByVal intSourceTypeID As Integer) As DataTable
            Dim arrParam(2) As SqlParameter

            arrParam(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            arrParam(0).Value = "getOperationListByGroupIdByTicketId"

            arrParam(1) = New SqlParameter("@intAttendantId", SqlDbType.Int)
            arrParam(1).Value = _intAttendantId

            ' Only 0 and 1 are handled. Any other value leaves the third slot as Nothing, so
            ' setting its Value below throws a NullReferenceException.
            If intSourceTypeID = 0 Then
                arrParam(2) = New SqlParameter("@intTicketId", SqlDbType.Int)
            ElseIf intSourceTypeID = 1 Then
                arrParam(2) = New SqlParameter("@intPermitId", SqlDbType.Int)
            End If

            arrParam(2).Value = _intTicketId

            Dim objDataTable As DataTable = Nothing

            If intSourceTypeID = 0 Then
                objDataTable = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_TicketOperations]", arrParam).Tables(0)
            ElseIf intSourceTypeID = 1 Then
                objDataTable = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitOperations]", arrParam).Tables(0)
            End If

            arrParam = Nothing
            Return objDataTable
        End Function

        ''' <summary>
        ''' Sends only the operation name and the attendant id to the ticket procedure. intTicketId
        ''' is not read here.
        ''' </summary>
        Public Function getOperationListByGroupId() As DataTable
            Dim arrParam(1) As SqlParameter

            arrParam(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            arrParam(0).Value = "getOperationListByGroupId"

            arrParam(1) = New SqlParameter("@intAttendantId", SqlDbType.Int)
            arrParam(1).Value = _intAttendantId

            Dim objDataTable As DataTable = Nothing

            objDataTable = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_TicketOperations]", arrParam).Tables(0)

            arrParam = Nothing
            Return objDataTable
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean = False ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Only records that Dispose has run. The class holds no connection or other resource
            ' that needs releasing.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
