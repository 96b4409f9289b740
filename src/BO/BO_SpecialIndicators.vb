Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports torriZa.DAL
Imports torriZa.Common 
Imports System.Data
Imports System.Data.SqlClient


Namespace BO
    ''' <summary>
    ''' Fetches the special indicator rows for one organisation. Set intOrganisationID before
    ''' calling the query, because the query reads the backing field at call time and an unset value
    ''' sends 0.
    ''' </summary>
    Public Class BO_SpecialIndicators
        Implements IDisposable

#Region "Special Indicators"

        Private _intOrganisationID As Integer
        Public Property intOrganisationID() As Integer
            Get
                Return _intOrganisationID
            End Get
            Set(ByVal value As Integer)
                _intOrganisationID = value
            End Set
        End Property


        ''' <summary>
        ''' Method used to return specialIndicators By OrganisationId
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getSpecialIndicatorsByOrganisationId() As DataTable

            ' In VB an array declared with upper bound 1 has two slots, one for each parameter
            ' below. Adding a parameter means raising this bound.
            Dim sqlParameterList(1) As SqlParameter
            sqlParameterList(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
            ' The procedure receives this operation name as @nvOperation, so the text must match
            ' exactly what the procedure expects.
            sqlParameterList(0).Value = "getSpecialIndicatorsByOrganisationId"

            sqlParameterList(1) = New SqlParameter("@intOrganisationID", SqlDbType.Int)
            sqlParameterList(1).Value = _intOrganisationID

            'Data table to store special indicator details
            Dim dtDetail As DataTable = Nothing

            ' Only the first result table is returned. If no result set comes back, Tables(0)
            ' throws, and database errors reach the caller unhandled.
            dtDetail = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_SpecialIndicators]", sqlParameterList).Tables(0)

            Return dtDetail

        End Function

#End Region

#Region " IDisposable Support "
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Dispose only records the flag. None of the class's fields hold objects that need
            ' releasing.
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' SuppressFinalize tells the runtime not to run a finalizer for this instance.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class
End Namespace
