' Runs a single stored-procedure query that lists the countries for one organisation. The caller
' sets intOrganisationID first and then calls getCountryListByOrgID. That method passes an
' operation name and the ID to the procedure through SqlHelper and returns the first result table.
' The IDisposable members hold no resources and only record that Dispose has run.
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Web

Namespace BO
Public Class BO_Country
    Implements IDisposable

#Region " local variables "
    Private _intOrganisationID As Integer
#End Region

#Region " properties "
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal value As Integer)
            _intOrganisationID = value
        End Set
    End Property
#End Region

#Region " public methods "
    Public Function getCountryListByOrgID() As DataTable

        ' param(1) gives a two-element array in Visual Basic. Slot 0 names the operation for the
        ' shared procedure and slot 1 carries the organisation ID, which is 0 if the property was
        ' never set.
        Dim param(1) As SqlParameter
        param(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50) : param(0).Value = "getCountryListByOrgID"
        param(1) = New SqlParameter("@intOrganisationId", SqlDbType.Int) : param(1).Value = intOrganisationID

        Dim dt As DataTable = Nothing

        ' Tables(0) takes the first result set. If the procedure returns none, this line throws
        ' and the exception reaches the caller.
        dt = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Country]", param).Tables(0)

        param = Nothing

        Return dt

    End Function
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Becomes True on the first Dispose, so later calls fall through without doing anything
    ''' further.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
