Imports System.Web.Services

''' <summary>
''' Exposes the two CPMS payment operations under new method names. Each request is passed unchanged
''' to a CPMStoADPWebService instance created together with this service object.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
 WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
 WebService([Namespace]:="http://torriza.welsanex.ie/")> _
Public Class CPMStoADPWebService2
    Inherits System.Web.Services.WebService

    Private CPMStoADPWebServiceObjRef As CPMStoADPWebService

    Public Sub New()
        MyBase.New
        Me.CPMStoADPWebServiceObjRef = New CPMStoADPWebService()
    End Sub

    <WebMethodAttribute()> _
    Public Function PayCPMSTicket2(ByVal objRequest As PayCPMSTicketRequest) As PayCPMSTicketResponse
        ' Returns whatever PayCPMSTicket returns. Exceptions from that call are not caught here.
        Return Me.CPMStoADPWebServiceObjRef.PayCPMSTicket(objRequest)
    End Function

    <WebMethodAttribute()> _
    Public Function UnPayCPMSTicket2(ByVal objRequest As UnPayCPMSTicketRequest) As UnPayCPMSTicketResponse
        Return Me.CPMStoADPWebServiceObjRef.UnPayCPMSTicket(objRequest)
    End Function
End Class
