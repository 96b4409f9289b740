Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Namespace BO
Public Class BO_Reason : Implements IDisposable

    Private _intOrganisationID As Integer

    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(value As Integer)
            _intOrganisationID = value
        End Set
    End Property

    ''' <summary>
    ''' Set intOrganisationID first. Unlike GenerateEvent, 0 is sent as 0, not NULL.
    ''' </summary>
    Public Function getReasonsByOrganisationId() As DataTable
        ' Create an Object for Storing the result set
        Dim dtResults As DataTable
        ' Create Parameter object and Set the Values of the Parameters
        Dim parameter(1) As SqlParameter
        parameter(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        parameter(0).Value = "getReasonsByOrganisationID"
        parameter(1) = New SqlParameter("@intOrganisationId", SqlDbType.Int)
        parameter(1).Value = _intOrganisationID
        ' Execute The Stored Procedure
        dtResults = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Reason]", parameter).Tables(0)
        'Set the Values of the Object to Nothing ,infavour of Garbage Collection
        parameter = Nothing
        ' Return Values
        getReasonsByOrganisationId = dtResults
    End Function

    Public Function getReasonsByTicketIdByAction(ByVal strAction As String, ByVal intTicketID As Integer) As DataTable
        ' Create an Object for Storing the result set
        Dim dtResults As DataTable
        ' Create Parameter object and Set the Values of the Parameters
        Dim parameter(2) As SqlParameter
        parameter(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        parameter(0).Value = "getReasonByActionName"
        ' The Integer ID widens to BigInt without loss.
        parameter(1) = New SqlParameter("@intTicketID", SqlDbType.BigInt)
        parameter(1).Value = intTicketID
        ' With Size 200, a longer action name is sent truncated to 200 characters.
        parameter(2) = New SqlParameter("@nvActionName", SqlDbType.NVarChar, 200)
        parameter(2).Value = strAction
        ' Execute The Stored Procedure
        dtResults = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Reason]", parameter).Tables(0)
        'Set the Values of the Object to Nothing ,infavour of Garbage Collection
        parameter = Nothing
        ' Return Values
        getReasonsByTicketIdByAction = dtResults
    End Function

    Public Function getReasonsByPermitIdByAction(ByVal strAction As String, ByVal intPermitID As Integer) As DataTable
        ' Create an Object for Storing the result set
        Dim dtResults As DataTable
        ' Create Parameter object and Set the Values of the Parameters
        Dim parameter(2) As SqlParameter
        parameter(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        parameter(0).Value = "getReasonByActionNamewithPermitID"
        ' The permit branch expects @intPermitID in place of @intTicketID.
        parameter(1) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
        parameter(1).Value = intPermitID
        parameter(2) = New SqlParameter("@nvActionName", SqlDbType.NVarChar, 200)
        parameter(2).Value = strAction
        ' Execute The Stored Procedure
        dtResults = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Reason]", parameter).Tables(0)
        'Set the Values of the Object to Nothing ,infavour of Garbage Collection
        parameter = Nothing
        ' Return Values
        getReasonsByPermitIdByAction = dtResults
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        disposedValue = True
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
