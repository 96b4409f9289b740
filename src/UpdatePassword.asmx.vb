Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols

<System.Web.Services.WebService(Namespace:="http://www.pcnservice.example/", _
Description:="This web service contains the function to perform Mark Appeal Acceptance Ready TMA 2004 action on selected ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class UpdatePassword
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Unlike the other services, the business method takes the request as an argument and returns
    ''' the response object directly.
    ''' </summary>
    <WebMethod()> _
    Public Function UpdatePassword(ByVal objRequest As UpdatePasswordRequestInfo) As UpdatePasswordResponseInfo
        ' This instance is returned only when UpdatePassword throws. A completed call replaces it
        ' with whatever the business object returns, including Nothing.
        Dim objResponse As New UpdatePasswordResponseInfo
        Dim objBO As New torriZa.BO.Authorisation()
        Try
            objResponse = objBO.UpdatePassword(objRequest)
        Catch ex As Exception
            ' Err.Number, set for the caught exception, is implicitly converted to the String
            ' ErrorCode.
            objResponse.ErrorCode = Err.Number
            objResponse.ErrorMessage = ex.Message
        End Try
        Return objResponse
    End Function

End Class
