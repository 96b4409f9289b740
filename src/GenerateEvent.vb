Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.DAL
Imports torriZa.BO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to edit existing Permit.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
 Public Class GenerateEvent
    Inherits System.Web.Services.WebService

    'in this service we are not assigning any value to ErrorCode property for GenerateEventResponseInfo class, that is because if we are reaching at last line than there is no error other wise the error message will be passed instead of assigning any value


    'assigning no value means ErrorCode  value will be empty, meanse operation is successfull   
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Generate Event,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
Public Function er(ByVal objRequest As GenerateEventRequestInfo) As GenerateEventResponseInfo
        ' A fresh response has empty ErrorCode and ErrorMessage, which callers read as success.
        Dim objResponse As New GenerateEventResponseInfo
        Dim objPermit As New BO_Events
        With objPermit
            .GenerateEventRequestInfo = objRequest
            Try
                ' If this throws, objResponse stays the fresh instance above and only its two
                ' error fields are filled. Anything set in the business object is lost.
                .GenerateEvent()
                'assigning the value of response from business layer class to Response of WebService
                objResponse = objPermit.GenerateEventResponseInfo
            Catch ex As Exception
                ' Err.Number is an Integer stored into a String property, so a code of 5 arrives
                ' as "5".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objPermit = Nothing

        Return objResponse

    End Function
End Class
