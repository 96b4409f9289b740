Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<WebService(Namespace:="http://torriza.example/")> _
Public Class CPMSPermits2
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' One CPMSPermits is created with each instance of this service class, and all three web
    ''' methods below forward to it.
    ''' </summary>
    Dim CPMSPermitsObjRef As New CPMSPermits

    ''' <summary>
    ''' Each method passes its request through unchanged and returns the delegate's response.
    ''' Nothing is caught here, so an exception reaches the caller as a SOAP fault.
    ''' </summary>
    <WebMethod()> _
    Public Function GetPermit2(ByVal objRequest As GetPermitRequest) As GetPermitResponse

        Return CPMSPermitsObjRef.GetPermit(objRequest)

    End Function

    <WebMethod()> _
    Public Function RenewPermit2(ByVal objRequest As RenewPermitRequest) As RenewPermitResponse

        Return CPMSPermitsObjRef.RenewPermit(objRequest)

    End Function

    <WebMethod()> _
    Public Function GetPermitByReg2(ByVal objRequest As GetPermitByRegRequest) As GetPermitByRegResponse

        Return CPMSPermitsObjRef.GetPermitByReg(objRequest)

    End Function

End Class
