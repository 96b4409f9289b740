Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

<WebService(Namespace:="http://www.torriza.example/", Description:="This web service contains the functions to perform the Pay Scratch Card action.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class PayScratchCard
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' This function Receives RequestInfo class object which contains required information to perform the Pay Scratch Card action. In return it will return ResponseInfo class object which will 
    ''' tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Pay Scratch Card action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function PayScratchCard(ByVal objRequest As PayScratchCardRequestInfo) As PayScratchCardResponseInfo

        Dim objResponse As New PayScratchCardResponseInfo

        Using objBO As New torriZa.BO.BO_ScratchCard

            With objBO

                .PayScratchCardRequestInfo = objRequest

                Try

                    .PayScratchCard()
                    objResponse.ErrorCode = .PayScratchCardResponseInfo.ErrorCode
                    objResponse.ErrorMessage = .PayScratchCardResponseInfo.ErrorMessage

                Catch ex As Exception

                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message

                End Try

            End With

        End Using

        Return objResponse

    End Function

End Class
