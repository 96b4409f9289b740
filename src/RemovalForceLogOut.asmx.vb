' Exposes one SOAP web method that forwards a force-logout request to BO_Ticket and reports the
' result. The request is set on the BO, RemovalForceLogOut runs, and its error code and message
' are copied into a new response. An exception from the call is caught and reported through the
' same two fields instead of a SOAP fault.
Imports System
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Web.HttpContext
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web.Script.Services

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Web.Services.WebServiceAttribute(Namespace:="http://tickets.example/", description:="This web service contains the functions to Force LogOut Action.")> _
Public Class RemovalForceLogOut
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' A member named Err hides the Visual Basic Err function inside this class. That is why the
    ''' catch block calls Information.Err() by its full name.
    ''' </summary>
    Public Property Err As Object

    <WebMethod(description:="Receives RequestInfo class object which contains required information to Configurable Mark. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function dt(ByVal objRequest As RemovalForceLogOutRequestInfo) As RemovalForceLogOutResponseInfo

        ' Instantiate ResponseInfo class object 
        Dim objResponse As New RemovalForceLogOutResponseInfo()
        ' Instantiate BO_Ticket Layer class
        Dim objBO_Ticket As New BO.BO_Ticket()

        With objBO_Ticket
            ' Set RemovalForceLogOutRequestInfo
            .removalForceLogOutRequestInfo = objRequest
            Try
                ' Call RemovalForceLogOut method in BO 
                .RemovalForceLogOut()
                ' Setting Error Code
                objResponse.ErrorCode = objBO_Ticket.removalForceLogOutResponseInfo.ErrorCode
                ' Setting Error Message
                objResponse.ErrorMessage = objBO_Ticket.removalForceLogOutResponseInfo.ErrorMessage
            Catch ex As Exception
                ' This reads the runtime error state set from the caught exception rather than
                ' this class's Err property. The Integer number is stored as text.
                objResponse.ErrorCode = Microsoft.VisualBasic.Information.Err().Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Ticket = Nothing
        Return objResponse
    End Function

End Class
