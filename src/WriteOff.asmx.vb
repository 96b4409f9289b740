' Exposes one SOAP web method that forwards a write-off request to BO_Ticket and returns its error
' code and message. The request is set on the BO, WriteOff runs, and the two values are copied
' from the BO's response. The BO is disposed whether or not the call throws, and an exception
' becomes ErrorCode and ErrorMessage instead of a SOAP fault.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO
Imports System.Xml.Serialization
Imports System.Web.HttpContext
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web.Script.Services
Imports System.ComponentModel

<System.Web.Services.WebService(Namespace:="http://tickets.example/", description:="This web service contains the functions to WriteOff.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class WriteOff
    Inherits System.Web.Services.WebService

    <WebMethod(description:="Receives RequestInfo class object which contains required information to Write Off operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function dr(ByVal objRequest As WriteOffRequestInfo) As WriteOffResponseInfo

        ' Instantiate ResponseInfo class object 
        Dim objResponse As New WriteOffResponseInfo()
        ' Instantiate BO_Ticket Layer class
        Dim objBO_Ticket As New torriZa.BO.BO_Ticket()

        With objBO_Ticket
            ' Set WriteOffRequestInfo
            .WriteOffRequestInfo = objRequest
            ' The Finally block below disposes the BO on both the success and the exception path.
            ' The error values are copied out before that happens.
            Try
                ' Call Write Off method in BO 
                .WriteOff()
                ' Setting Error Code
                objResponse.ErrorCode = objBO_Ticket.WriteOfftResponseInfo.ErrorCode
                ' Setting Error Message
                objResponse.ErrorMessage = objBO_Ticket.WriteOfftResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number comes from the caught exception and is stored as text in the String
                ' property.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            Finally
                ' Release BO_Ticket resources
                objBO_Ticket.Dispose()
            End Try
        End With
        ' The BO has already been disposed in Finally; this only clears the local reference.
        objBO_Ticket = Nothing
        Return objResponse
    End Function

End Class
