' Reads stage data through the single stored procedure [dbo].[GTKT_SP_Stage], with the
' @nvOperation value choosing the mode: "GETALL" returns a DataSet of every row, and
' "getNextStageDaysByStageId" returns one integer for the stage in intStageId. Set intStageId
' before the second call, because that call sends the field as @intStageId. Both calls use the
' connection string in BO_Common.strConnStr.
Imports System.Data
Imports torriZa.DAL
Namespace BO
Public Class BO_Stage
    Public Sub New()

    End Sub

#Region "Properties"
    Public Property intStageId() As Integer
        Get
            Return Me._intStageId
        End Get
        Set(ByVal Value As Integer)
            Me._intStageId = Value
        End Set
    End Property
    Private _intStageId As Integer
#End Region
    Public Function getStageList() As DataSet
        Dim oParam(0) As SqlClient.SqlParameter
        oParam(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        oParam(0).Value = "GETALL"
        Dim dt As DataSet = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Stage]", oParam)
        oParam = Nothing
        Return dt
    End Function

    Public Function getNextStageDaysByStageId() As Integer
        Dim oParam(1) As SqlClient.SqlParameter
        oParam(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        oParam(0).Value = "getNextStageDaysByStageId"
        oParam(1) = New SqlClient.SqlParameter("@intStageId", SqlDbType.Int)
        oParam(1).Value = _intStageId
        ' There is no handler here, so a failed query or a result that CInt cannot convert reaches
        ' the caller as an exception.
        Dim intDays As Integer = CInt(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Stage]", oParam))
        Return intDays
    End Function

End Class
End Namespace
