Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
''' <summary>
''' Calls [dbo].[GTKT_SP_MainMenu] with a chosen operation and returns the result as a DataSet. Two
''' of the queries take their key from properties rather than from arguments, so callers must set
''' those properties first.
''' </summary>
Public Class BO_MainMenu : Implements IDisposable

    ''' <summary>
    ''' Read by getChildNodeDetailsbyParentID. Set it before that call, otherwise the default 0 is
    ''' sent as the parent.
    ''' </summary>
    Private _intParent As Integer
    ''' <summary>
    ''' Read by getMenuDetailsbyMenuID. It stays 0 when never set.
    ''' </summary>
    Private _intMenuID As Integer

    Public Property intParent() As Integer
        Get
            Return _intParent
        End Get
        Set(ByVal value As Integer)
            _intParent = value
        End Set
    End Property

    Public Property intMenuID() As Integer
        Get
            Return _intMenuID
        End Get
        Set(ByVal value As Integer)
            _intMenuID = value
        End Set
    End Property

    ''' <summary>
    ''' Sends only the operation text, so the procedure branch alone decides which rows count as
    ''' root nodes.
    ''' </summary>
    Public Function getRootNodeDetails() As DataSet

        Dim params(1) As SqlParameter
        Dim dsResults As DataSet = Nothing

        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getRootNodeDetails"

        dsResults = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MainMenu]", params)

        params = Nothing
        getRootNodeDetails = dsResults

    End Function
    ''' <summary>
    ''' Takes no argument and filters by intParent, so that property must be set before calling.
    ''' </summary>
    Public Function getChildNodeDetailsbyParentID() As DataSet

        Dim params(1) As SqlParameter
        Dim dsResults As DataSet = Nothing

        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getChildNodeDetailsbyParentID"

        params(1) = New SqlParameter("@int_Parent", SqlDbType.Int)
        ' The property is read at call time, so changing intParent between calls on one instance
        ' queries a different parent.
        params(1).Value = _intParent

        dsResults = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MainMenu]", params)

        params = Nothing
        getChildNodeDetailsbyParentID = dsResults

    End Function

    ''' <summary>
    ''' Takes its key from intMenuID. With the default 0, the procedure receives 0 as the menu id.
    ''' </summary>
    Public Function getMenuDetailsbyMenuID() As DataSet

        Dim params(1) As SqlParameter
        Dim dsResults As DataSet = Nothing

        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getMenuDetailsbyMenuID"

        params(1) = New SqlParameter("@intMenuID", SqlDbType.Int)
        params(1).Value = _intMenuID

        dsResults = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MainMenu]", params)

        params = Nothing
        getMenuDetailsbyMenuID = dsResults

    End Function

    ''' <summary>
    ''' Like getRootNodeDetails, this passes no filter and returns whatever the getMenuDetails
    ''' branch selects.
    ''' </summary>
    Public Function getMenuDetails() As DataSet

        Dim params(1) As SqlParameter
        Dim dsResults As DataSet = Nothing

        params(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        params(0).Value = "getMenuDetails"

        dsResults = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_MainMenu]", params)

        params = Nothing
        getMenuDetails = dsResults

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only marks the instance as disposed and suppresses finalization; no database resources
        ' are held between calls.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
