Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports torriZa.DAL
Imports torriZa.Common 
Imports System.Data
Imports System.Data.SqlClient


Namespace BO
    ''' <summary>
    ''' Loads vehicle lookup lists: makes, colours, and the models of one make. Set
    ''' intOrganizationId before any call, and intMakeId too before asking for models. Each query
    ''' reads the properties when it runs, and unset values go to the database as 0.
    ''' </summary>
    Public Class BO_Vehicle
        Implements IDisposable

        Private _intOrganizationId As Integer
        Public Property intOrganizationId() As Integer
            Get
                Return _intOrganizationId
            End Get
            Set(ByVal value As Integer)
                _intOrganizationId = value
            End Set
        End Property

        Private _intMakeId As Integer
        Public Property intMakeId() As Integer
            Get
                Return _intMakeId
            End Get
            Set(ByVal value As Integer)
                _intMakeId = value
            End Set
        End Property

        ''' <summary>
        ''' Runs the make procedure with operation GETALL and returns its first result table.
        ''' </summary>
        Public Function getMakeList() As DataTable

            ' An upper bound of 1 gives two parameter slots.
            Dim sqlParameterList(1) As SqlParameter
            sqlParameterList(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            sqlParameterList(0).Value = "GETALL"

            sqlParameterList(1) = New SqlParameter("@intOrganizationId", SqlDbType.NVarChar, 50)
            sqlParameterList(1).Value = intOrganizationId

            'Data table to store get make Details
            Dim dtDetail As DataTable = Nothing

            ' Tables(0) throws if the procedure returns no result set. SQL errors are not caught
            ' here.
            dtDetail = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Make]", sqlParameterList).Tables(0)

            Return dtDetail
        End Function


        ''' <summary>
        ''' Works like getMakeList but against the colour procedure. The same GETALL operation name
        ''' is used, and the procedure name alone decides which list comes back.
        ''' </summary>
        Public Function getColourList() As DataTable

            Dim sqlParameterList(1) As SqlParameter
            sqlParameterList(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            sqlParameterList(0).Value = "GETALL"

            sqlParameterList(1) = New SqlParameter("@intOrganizationId", SqlDbType.NVarChar, 50)
            sqlParameterList(1).Value = intOrganizationId

            'Data table to store get colour Details
            Dim dtDetail As DataTable = Nothing

            dtDetail = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Colour]", sqlParameterList).Tables(0)

            Return dtDetail
        End Function


        Public Function getModelListByMakeId() As DataTable

            ' An upper bound of 2 gives three slots. Adding a parameter without raising the bound
            ' fails with an index error at the assignment.
            Dim sqlParameterList(2) As SqlParameter
            sqlParameterList(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            sqlParameterList(0).Value = "GETALL"

            sqlParameterList(1) = New SqlParameter("@intOrganizationId", SqlDbType.Int)
            sqlParameterList(1).Value = intOrganizationId

            sqlParameterList(2) = New SqlParameter("@intMakeId", SqlDbType.Int)
            sqlParameterList(2).Value = intMakeId

            'Data table to store Models for the selected Make Details
            Dim dtDetail As DataTable = Nothing

            dtDetail = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Model]", sqlParameterList).Tables(0)

            Return dtDetail
        End Function

#Region " IDisposable Support "
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Dispose only records the flag. No held objects are released.
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' SuppressFinalize stops the runtime from queuing this instance for finalization.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class
End Namespace
