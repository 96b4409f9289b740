Imports Microsoft.VisualBasic
Imports System.data
Imports System.Data.SqlClient
Imports torriZa.DAL

Namespace BO

    ''' <summary>
    ''' Single lookup class: getReportPathByAttendantID asks the shared report procedure for a path
    ''' and returns it, and disposing only sets the flag.
    ''' </summary>
    Public Class BO_Report
        Implements IDisposable

#Region "Memeber Data"
        Dim disposedValue As Boolean = False        ' To detect redundant calls
#End Region


#Region "Public Function"

        ''' <summary>
        ''' To get Report Path attendant ID
        ''' 
        ''' </summary>
        ''' <param name="intAttendantID"></param>
        ''' <param name="strReportName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getReportPathByAttendantID(ByVal intAttendantID As Integer, ByVal strReportName As String) As String
            ' Sends the fixed operation name getReportPathByAttendantID, the attendant ID and the
            ' report name to [dbo].[GTKT_SP_Report].
            Dim params(2) As SqlParameter
            params(0) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 100)
            params(0).Value = "getReportPathByAttendantID"
            params(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
            params(1).Value = intAttendantID
            params(2) = New SqlParameter("@nv_ReportName", SqlDbType.NVarChar, 400)
            params(2).Value = strReportName

            Dim strReturnReportPath As String
            ' There is no Try here, so SQL errors and a failed CStr conversion reach the caller
            ' unhandled.
            Dim strReportPath As String = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Report]", params))
            If strReportName Is Nothing Then
                strReportName = String.Empty
            End If
            params = Nothing
            strReturnReportPath = strReportPath
            Return strReturnReportPath
        End Function
#End Region

#Region "public function"

        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            disposedValue = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class
End Namespace
