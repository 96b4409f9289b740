' Stand-in for the PayServe Third Party Interface web-reference proxy (a card-payment service, not
' rebuilt): Request takes the request XML the callers make from Xml/RequestXml.xml and answers in the
' service's response shape without reaching a network. It declines (response code 2001) unless a test's
' own call asked GatewayStandIn for one approval, which answers 2000 with an auth code.
Imports System.Xml

Namespace PayserveThirdPartyInterface

    Public Class AuthHeader
        Public LogonID As String
        Public LogonAuthKey As String
    End Class

    Public Class PayserveThirdPartyInterface
        Public Property Url As String
        Public Property AuthHeaderValue As AuthHeader

        Public Function Request(ByVal requestXml As String) As String
            Dim requestDoc As New XmlDocument()
            requestDoc.LoadXml(requestXml)
            Dim reference As String = Guid.NewGuid().ToString("N")
            Dim approved As Boolean = GatewayStandIn.ApprovedByTest()
            Return "<NewDataSet xmlns=""urn:payserve-stand-in""><response><response_code>" & If(approved, "2000", "2001") &
                "</response_code><message>" & If(approved, "Approved", "Declined") & "</message><transaction_ref>" & reference &
                "</transaction_ref></response><auth_response><auth_code>" & If(approved, reference.Substring(0, 6).ToUpper(), "") &
                "</auth_code></auth_response><terminal><id>1</id></terminal></NewDataSet>"
        End Function
    End Class

End Namespace
