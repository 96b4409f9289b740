Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Public Class BO_Organization : Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Filter read only by getOrganizationListByAttendantId. The two id lookups take their id as an
    ''' argument and ignore this field.
    ''' </summary>
    Private _intAttendantId As Integer

#Region "Properties"
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property

#End Region

#Region "Function"


    ''' <summary>
    ''' get organization List By Attendant id
    ''' </summary>
    Public Function getOrganizationListByAttendantId() As DataTable

        ' Each method here sends two parameters to the same procedure. @nvOperation picks the
        ' branch by name, and the second parameter carries the id to look up.
        Dim params(1) As SqlClient.SqlParameter
        params(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getOrganizationListByAttendantId"

        params(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        params(1).Value = _intAttendantId

        Dim OrganizationListByAttendantId As DataTable = Nothing
        ' Only the first result set is kept. Tables(0) throws if the procedure returns no result
        ' set.
        OrganizationListByAttendantId = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Organization]", params).Tables(0)
        Erase params
        Return OrganizationListByAttendantId
    End Function


    ''' <summary>
    ''' get organization id by tickt id
    ''' </summary>
    Public Function getOrganizationIdByTicketId(intTicketId As Integer) As Integer

        Dim params(1) As SqlClient.SqlParameter
        params(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getOrganizationIdByTicketId"

        params(1) = New SqlClient.SqlParameter("@intTicketId", SqlDbType.Int)
        params(1).Value = intTicketId

        ' CInt converts the scalar. If the scalar is Nothing, CInt returns 0; if it is DBNull,
        ' CInt throws InvalidCastException. A result of 0 can therefore mean that nothing matched
        ' the ticket.
        Dim intOrganizationID As Integer = CInt(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Organization]", params))
        Erase params
        Return intOrganizationID
    End Function


    ''' <summary>
    ''' get organization id by attendant id
    ''' </summary>
    Public Function getOrganizationIdByAttendantId(intAttendantId As Integer) As Integer

        Dim params(1) As SqlClient.SqlParameter
        params(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getOrganizationIdByAttendantId"

        params(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        params(1).Value = intAttendantId

        ' Same conversion rules as getOrganizationIdByTicketId, but keyed by the attendant id
        ' passed in rather than the intAttendantId property.
        Dim intOrganizationID As Integer = CInt(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Organization]", params))
        Erase params
        Return intOrganizationID
    End Function

#End Region

#Region "Dispose"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only records that disposal ran. The class holds a single integer, so there is nothing to
        ' release.
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
