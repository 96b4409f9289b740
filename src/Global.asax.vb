Imports System.Configuration
Imports System.Web
Imports torriZa.BO

''' <summary>
''' The application's start: the Application values the services read, and for each request the
''' council database's connection string that BO_Common.strConnStr reads.
''' </summary>
Public Class Global_asax
    Inherits HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        Application("ExternalWSlogFileName") = ConfigurationManager.AppSettings("ExternalWSlogFileName")
        Application("ExternalWSloggingOn") = ConfigurationManager.AppSettings("ExternalWSloggingOn")
    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        HttpContext.Current.Items(BO_Common._DB_) = torriZaSystem.GetConnectionString(BO_Common.strAppName)
    End Sub

End Class
