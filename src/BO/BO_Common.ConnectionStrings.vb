' Loads two named connection strings from configuration into shared fields, which business classes
' such as BO_Contravention pass to their database calls.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Configuration
Imports torriZa.DAL


Namespace BO
Partial Public Class BO_Common
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Read once, when the class is first used; a missing name makes that first use throw.
    ''' </summary>
    Public Shared strConnStr As String = System.Configuration.ConfigurationManager.ConnectionStrings("GTK_GENERAL").ConnectionString
    Public Shared strConnStrGrid As String = System.Configuration.ConfigurationManager.ConnectionStrings("GTK_GRID").ConnectionString
End Class
End Namespace
