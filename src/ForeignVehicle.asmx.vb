Imports System.Web.Services
Imports System.Web.Services.Protocols

''' <summary>
''' A single web method that returns fixed text. It reads no request data and calls no other code.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ForeignVehicle
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Public Function HelloWorld() As String
        ' Every call returns this literal.
        Return "Hello World"
    End Function

End Class
