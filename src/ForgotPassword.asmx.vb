Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://www.ticketing.example/", Description:="This web service contains the function to perform Mark Appeal Acceptance Ready TMA 2004 action on selected ticket.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ForgotPassword
    Inherits System.Web.Services.WebService

    <WebMethod()>
    Public Function UpdatePassword(ByVal nv_PasswordHash As String, ByVal int_AttendantID As Integer) As Boolean

        Dim objAuth As New Authorisation

        objAuth.UpdatedPassword(nv_PasswordHash, int_AttendantID)

        UpdatePassword = True

    End Function

End Class
