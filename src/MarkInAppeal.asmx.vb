Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO


<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the functions for Mark In Appeal operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkInAppeal
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Passes the request to BO_Ticket.MarkInAppeal and returns a new response built from the
    ''' ticket's error fields.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark In Appeal for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkInAppeal(ByVal objRequest As MarkInAppealRequestInfo) As MarkInAppealResponseInfo

        Dim objResponseInfo As New MarkInAppealResponseInfo
        ' A fresh BO_Ticket for each call, so requests share no ticket state.
        Dim objTicket As New BO_Ticket
        With objTicket
            ' The request has to be assigned first, because MarkInAppeal is called without
            ' arguments.
            .MarkInAppealRequestInfo = objRequest
            Try

                ' Call the MarkInAppeal method
                .MarkInAppeal()

                ' Copy the response of MarkInAppeal
                objResponseInfo.ErrorCode = objTicket.MarkInAppealResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objTicket.MarkInAppealResponseInfo.ErrorMessage


            Catch ex As Exception
                ' Err.Number is converted to a string. The exception message is returned instead
                ' of a SOAP fault.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With

        ' The returned object holds either the copied ticket results or the exception details.
        Return objResponseInfo
    End Function

End Class
