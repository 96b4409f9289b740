' Exposes the Word Letter Out action as a web method: the request is handed to a BO_Ticket and its
' WordLetterOut method runs. The error code and message from the business object's response are
' then copied into a new response. Exceptions from the action come back in that response through
' Err.Number and the exception message.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO
Imports torriZa.Utilities

<WebService(Namespace:="http://www.ticketservice.example/", Description:="This web service contains the functions to perform the Word Letter Out action.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class WordLetterOut
    Inherits System.Web.Services.WebService
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the word Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function WordLetterOut(ByVal objRequest As WordLetterOutRequestInfo) As WordLetterOutResponseInfo
        Dim objResponse As New WordLetterOutResponseInfo()
        ' Using disposes the business object when the block ends, whether the action returned or
        ' threw; the strings were already copied out, so the returned response is unaffected.
        Using objBO_Ticket As New BO_Ticket()
            With objBO_Ticket
                .WordLetterOutRequestInfo = objRequest
                Try
                    .WordLetterOut()
                    objResponse.ErrorCode = objBO_Ticket.WordLetterOutResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objBO_Ticket.WordLetterOutResponseInfo.ErrorMessage
                Catch ex As System.Exception
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using

        Return objResponse
    End Function

End Class
