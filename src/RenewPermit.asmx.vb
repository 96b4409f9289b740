' Exposes the permit renewal as a web method that passes the request to a BO_Permit and runs
' RenewPermit. It returns the business object's own response object rather than a copy of its
' fields. If the call throws, the response built at the start is returned with Err.Number and the
' exception message.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

<WebService(Namespace:="http://www.ticketservice.example/", Description:="This web service contains the function to Renew Permit.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class RenewPermit
    Inherits System.Web.Services.WebService
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Renew Permit,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function RenewPermit(ByVal objRequest As RenewPermitRequestInfo) As RenewPermitResponseInfo
        Dim objResponse As New RenewPermitResponseInfo()
        Dim objBo_Permit As New torriZa.BO.BO_Permit
        With objBo_Permit
            .RenewPermitRequestInfo = objRequest
            Try
                .RenewPermit()
                ' Replaces the local response with the business object's instance, so whatever
                ' that instance holds is what the caller receives.
                objResponse = objBo_Permit.RenewPermitResponseInfo
            Catch ex As System.Exception
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBo_Permit = Nothing
        RenewPermit = objResponse
    End Function
End Class
