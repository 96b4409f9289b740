Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Public Class BO_Bailiff : Implements IDisposable
    ''' <summary>
    ''' Set to True by Dispose(Boolean). Nothing else is released, because the class holds only an
    ''' integer id.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Organization filter sent by getBailiffListByOrgId. Set intOrganizationId before that call,
    ''' because an unset field sends 0.
    ''' </summary>
    Private _intOrganizationId As Integer

#Region "Properties"
    Public Property intOrganizationId() As Integer
        Get
            Return _intOrganizationId
        End Get
        Set(ByVal value As Integer)
            _intOrganizationId = value
        End Set
    End Property

#End Region

#Region "Function"


    ''' <summary>
    ''' get Bailiff List By Org id
    ''' </summary>
    Public Function getBailiffListByOrgId() As DataTable

        ' params(1) gives two slots, 0 and 1. The first holds the operation name that picks the
        ' branch inside the shared procedure; the second holds the organization id.
        Dim params(1) As SqlClient.SqlParameter
        params(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getBailiffListByOrgId"

        params(1) = New SqlClient.SqlParameter("@intOrganizationId", SqlDbType.Int)
        params(1).Value = _intOrganizationId

        Dim BailiffListByOrgId As DataTable = Nothing
        ' Only the first result set is returned. If the procedure returns no result set, Tables(0)
        ' throws instead of giving an empty table.
        BailiffListByOrgId = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Bailiff]", params).Tables(0)
        Erase params
        Return BailiffListByOrgId
    End Function
#End Region

#Region "Dispose"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
