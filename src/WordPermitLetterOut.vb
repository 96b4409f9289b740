Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Web.Script.Services

<WebService(Namespace:="http://tempuri.org/")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class WordPermitLetterOut
   Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the word Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function WordLetterOut(ByVal objRequest As WordLetterOutRequestInfo) As WordLetterOutResponseInfo
        Dim objWordLetterOutResponseInfo As New WordLetterOutResponseInfo()
        ' Using disposes the business object when the block ends, whether the call succeeds or the
        ' Catch runs.
        Using objBO_Ticket As New BO.BO_Ticket()
            With objBO_Ticket
                .WordLetterOutRequestInfo = objRequest
                Try
                    ' The web method is named WordLetterOut, but the business call is
                    ' WordPermitLetterOut. Its result comes back through
                    ' WordLetterOutResponseInfo.
                    .WordPermitLetterOut()
                    objWordLetterOutResponseInfo.ErrorCode = objBO_Ticket.WordLetterOutResponseInfo.ErrorCode
                    objWordLetterOutResponseInfo.ErrorMessage = objBO_Ticket.WordLetterOutResponseInfo.ErrorMessage
                Catch ex As Exception
                    objWordLetterOutResponseInfo.ErrorCode = Err.Number
                    objWordLetterOutResponseInfo.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        Return objWordLetterOutResponseInfo
    End Function

End Class
