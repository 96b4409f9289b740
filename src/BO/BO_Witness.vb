Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO
Public Class BO_Witness
    Implements IDisposable

    Public Sub New()

    End Sub

    Public Function getWitnessListByTicketID(intTicketID As Integer) As DataTable
        Dim objTable As DataTable
        ' param(1) gives two slots, indices 0 and 1, because a VB array declaration states the
        ' upper bound and not the length.
        Dim param(1) As SqlParameter
        param(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        param(0).Value = "getWitnessListByTicketID"
        param(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        param(1).Value = intTicketID
        objTable = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Witness]", param).Tables(0)
        param = Nothing
        Return objTable
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only sets the flag; this class releases no resources, and the disposing argument is not
        ' checked.
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
