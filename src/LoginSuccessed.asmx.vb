Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

''' <summary>
''' Exposes one SOAP operation that sends no response body back to the caller.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to update success bit from the tbl_Event table if the user Successed to login.")> <WebServiceBindingAttribute(ConformsTo:=WsiProfiles.BasicProfile1_1)> <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class LoginSuccessed
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives one integer parameter intEventId which will be updated, no response object will send back as result.")> _
Public Sub updateSuccessBit(ByVal intEventId As Integer)
        Dim objTicket = New torriZa.BO.BO_Ticket

        ' Finally disposes the business object whether or not LoginSuccessed throws. There is no
        ' Catch, so an exception still reaches the client as a SOAP fault.
        Try
            objTicket.LoginSuccessed(intEventId)
        Finally
            objTicket.Dispose()
        End Try

        objTicket = Nothing
    End Sub

End Class
