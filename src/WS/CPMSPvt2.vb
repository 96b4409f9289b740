' Exposes two web methods that hand each request unchanged to one shared CPMSPvt object and return
' whatever it produces.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Namespace WS
<WebService(Namespace:="http://pvt.example/")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class CPMSPvt2
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Created once per service object and used by both methods; neither method catches exceptions,
    ''' so any error from it reaches the caller as a SOAP fault.
    ''' </summary>
    Dim CPMSPvtObjRef As New CPMSPvt()

    <WebMethod()> _
    Public Function GetPVTs2(ByVal objRequest As GetPVTsRequest) As GetPVTsResponse
        Return CPMSPvtObjRef.GetPVTs(objRequest)
    End Function
    <WebMethod()> _
    Public Function SearchPVT2(ByVal objRequest As SearchPVTRequest) As SearchPVTResponse
        Return CPMSPvtObjRef.SearchPVT(objRequest)
    End Function


End Class
End Namespace
