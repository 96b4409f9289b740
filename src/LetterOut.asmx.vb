' Exposes one SOAP web method, addToMailMerge, which hands a letterOutRequestInfo to a BO_Ticket
' object and runs its letterOut method. It returns a letterOutResponseInfo carrying the error code
' and message that object reports, or the caught exception's Err.Number and text.
Imports System.Web.Services
Imports System.Xml.Serialization


''' <summary>
''' the webservice containing the function to perform the letter out action
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the Letter Out action.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class LetterOut
    Inherits System.Web.Services.WebService


    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function addToMailMerge(ByVal objRequest As letterOutRequestInfo) As letterOutResponseInfo

        Dim objResponse As letterOutResponseInfo = New letterOutResponseInfo

        ' The Using block disposes the BO_Ticket after the response fields are copied, including
        ' after a caught exception. Construction sits outside the Try, so a failure there reaches
        ' the caller as a SOAP fault.
        Using objBO As New torriZa.BO.BO_Ticket
            With objBO
                .letterOutRequestInfo = objRequest
                Try
                    .letterOut()

                    objResponse.ErrorCode = objBO.letterOutResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objBO.letterOutResponseInfo.ErrorMessage
                Catch ex As Exception
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using

        Return objResponse
    End Function
End Class
