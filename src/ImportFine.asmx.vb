' Exposes a SOAP operation that passes one fine record to the BO_Fine business object for import
' and returns the result. Unlike the ticket services, the business object's whole response object
' is returned, so its intFineId reaches the caller as well as the error fields.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services.WebService
Imports System.Web.Services.WebServiceBinding

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<WebService(Namespace:="http://www.enforcement.example/",
Description:="This web service contains the function to add new Permit.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class ImportFine
    Inherits WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Import Fine,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function Import(ByVal objRequest As ImportFineRequestInfo) As ImportFineResponseInfo
        Dim objResponse As New ImportFineResponseInfo
        With New torriZa.BO.BO_Fine
            .ImportFineRequestInfo = objRequest
            Try
                .ImportFine()
                ' This replaces the locally built response with the business object's own
                ' instance, so everything it set is passed on unchanged.
                objResponse = .ImportFineResponseInfo
            Catch ex As Exception
                ' An exception in ImportFine skips the assignment above, so these writes land on
                ' the fresh response whose strings start out empty.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function
End Class
