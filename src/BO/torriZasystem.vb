' Resolves a council's database connection string by looking up its database name in the master
' database and keeps the result in the ASP.NET cache for ten minutes.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.Mail
Imports System.Web.Caching
Imports torriZa.DAL

Namespace BO
Public Class torriZaSystem

    ''' <summary>
    ''' Gets the connection string with the given councils' configuration name. It also caches the values
    ''' </summary>
    ''' <param name="configName">Name of the council in the council configurations table</param>
    Public Shared Function GetConnectionString(ByVal configName As String) As String
        Dim connStr As String
        ' The cache key is the lowercased name plus "_db_", so "CouncilA" becomes "councila_db_"
        ' and names differing only in case share one entry. The line needs HttpContext.Current,
        ' which is Nothing outside a web request, and a Nothing configName fails on ToLower.
        connStr = HttpContext.Current.Cache(String.Format("{0}_db_", configName.ToLower()))
        If Not String.IsNullOrEmpty(connStr) Then
            Return connStr
        End If
        Dim masterConStr = ConfigurationManager.ConnectionStrings("MasterDB").ConnectionString
        Dim strSqLcommand = "SELECT nv_DBName FROM dbo.tbl_CouncilConfigurations WHERE Is_Active=1 AND nv_CouncilName=@nv_CouncilName"
        Dim params(1) As SqlParameter
        params(0) = New SqlParameter("@nv_CouncilName", SqlDbType.NVarChar, 100)
        params(0).Value = configName
        Dim DBName As String = SqlHelper.ExecuteScalar(masterConStr, CommandType.Text, strSqLcommand, params)
        ' A council that is missing or inactive yields Nothing, and that result is not cached, so
        ' every such call queries the master database again.
        If Not String.IsNullOrEmpty(DBName) Then
            Dim strTemplateConnString As String = ConfigurationManager.AppSettings("TemplateConnectionString")
            ' The appSettings template receives the database name in its {0} placeholder.
            strTemplateConnString = String.Format(strTemplateConnString, DBName)
            ' The expiry is absolute, ten minutes after insertion, with no sliding, so a changed
            ' database name takes effect within ten minutes.
            HttpContext.Current.Cache.Insert(String.Format("{0}_db_", configName.ToLower()), strTemplateConnString, Nothing, DateTime.Now.AddMinutes(10), Cache.NoSlidingExpiration)
            Return strTemplateConnString
        Else
            Return Nothing
        End If
    End Function
End Class
End Namespace
