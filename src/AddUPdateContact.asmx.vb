Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols

<System.Web.Services.WebService(Namespace:="http://www.pcnservice.example/", _
Description:="This web service contains the function to add update contact.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AddUPdateContact
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Exposed as a SOAP operation. Exceptions thrown by the business call, or while reading its
    ''' result, come back to the caller in ErrorCode and ErrorMessage instead of as a SOAP fault.
    ''' Building the business object and handing it the request happen before the Try.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to add update contact,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function AddUpdateContact(ByVal objRequest As AddUPdateContactRequestInfo) As AddUPdateContactResponseInfo
        Dim objResponse As New AddUPdateContactResponseInfo
        Dim objBO As New torriZa.BO.BO_Contact()
        With objBO
            ' The request is passed in through a property, because the AddUpdateContact call below
            ' takes no arguments.
            .AddUpdateContactRequestInfo = objRequest
            Try
                .AddUpdateContact()
                ' The codes are copied from the business object's own response. If that response
                ' is Nothing, the resulting NullReferenceException lands in the Catch below.
                objResponse.ErrorCode = objBO.AddUpdateContactResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO.AddUpdateContactResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Inside a Visual Basic Catch block, Err.Number holds the number for the caught
                ' exception. It is implicitly converted to the String ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try
        End With
        objBO = Nothing
        Return objResponse
    End Function

End Class
