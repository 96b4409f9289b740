Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Imports torriZa.BO

''' <summary>
''' Exposes addPermit as a SOAP web method. The deserialized request goes to a BO_Permit,
''' addPermitSafely does the work, and that object's response is returned. On any exception, the
''' fresh response made at the start is returned instead, with the error number and message filled
''' in, rather than a SOAP fault.
''' </summary>
<WebService(Namespace:="http://www.torriZa.example/", _
 Description:="This web service contains the function to add new Permit.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AddPermit
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to add new Permit,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function addPermit(ByVal objRequest As addPermitRequestInfo) As addPermitResponseInfo
        Dim objResponse As New addPermitResponseInfo
        Dim objPermit As New BO_Permit
        With objPermit
            .addPermitRequestInfo = objRequest
            Try
                .addPermitSafely()
                objResponse = .addPermitResponseInfo
            Catch ex As Exception
                ' VB sets Err for exceptions caught in a Catch block, and its Integer number is
                ' stored here as the string ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objPermit = Nothing
        Return objResponse
    End Function

End Class
