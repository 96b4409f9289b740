' Wraps a generated SOAP proxy for the Payserve third-party payment service. The constructor
' builds the proxy, points it at a URL from configuration and attaches a logon header, and Request
' then performs one card transaction. Request fills an XML template file with values from a
' RequestInfo, sends the resulting string through the proxy, and maps selected nodes of the reply
' into a new ResponseInfo. Before each send it installs a certificate check that accepts the
' server only when standard TLS validation reports no errors. The template is read from the web
' application's Xml folder, so a request must run inside an ASP.NET request context.
Imports torriZa.BO
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Net.Security
Imports System.Xml
Imports System.Text
Imports System.Web

Namespace PayservePaymentIntegration

    Public Class PayserveThirdPartyCore

        ''' <summary>
        ''' Configured proxy shared by every Request call on this instance; replacing it through the
        ''' property bypasses the URL and header setup done in the constructor.
        ''' </summary>
        Private _PayserveThirdPartyObject As PayserveThirdPartyInterface.PayserveThirdPartyInterface

        Public Sub New()
            ' Each configuration step has its own Try so that the thrown message names the step
            ' that failed; the original exception is not attached as the inner exception.
            Try
                ' Create a a new proxy for the Payserve Third Party Interface.
                _PayserveThirdPartyObject = New PayserveThirdPartyInterface.PayserveThirdPartyInterface()
            Catch ex As Exception
                Throw New Exception("Error creating the Payserve Third Party Interface WebService proxy.")
            End Try
            Try
                ' Set the Url property of the proxy to the appropriate value held in the configuration file.
                _PayserveThirdPartyObject.Url = System.Configuration.ConfigurationManager.AppSettings("PayserveThirdPartyInterface.PayserveThirdPartyInterface")
            Catch ex As Exception
                Throw New Exception("Error reading the Payserve WebService URL key from the configuration file.")
            End Try
            ' Header object sent with every call the proxy makes; it is filled from two separate
            ' configuration keys.
            Dim header As New PayserveThirdPartyInterface.AuthHeader()
            Try
                header.LogonID = System.Configuration.ConfigurationManager.AppSettings("LogonID")
            Catch ex As Exception
                Throw New Exception("Error reading the Payserve Logon ID key from the configuration file.")
            End Try
            Try
                header.LogonAuthKey = System.Configuration.ConfigurationManager.AppSettings("LogonAuthKey")
            Catch ex As Exception
                Throw New Exception("Error reading the Payserve Logon Auth key from the configuration file.")
            End Try

            ' Set the proxy authentication header.
            _PayserveThirdPartyObject.AuthHeaderValue = header
        End Sub


        Public Property PayserveThirdPartyObject As PayserveThirdPartyInterface.PayserveThirdPartyInterface
            Get
                Return _PayserveThirdPartyObject
            End Get
            Set(ByVal value As PayserveThirdPartyInterface.PayserveThirdPartyInterface)
                _PayserveThirdPartyObject = value
            End Set
        End Property


        Private Function GenerateRequestString(ByRef reqInfo As RequestInfo) As String


            Dim requestXmlDoc As New XmlDocument()
            ' HttpContext.Current is only available during a web request; MapPath resolves the
            ' application-relative path to a file on disk.
            requestXmlDoc.Load(HttpContext.Current.Server.MapPath("~/Xml/RequestXml.xml"))

            Dim requestXmlString As StringBuilder
            ' InnerXml gives the template as markup text, so the replacements below work on raw
            ' XML rather than on nodes.
            requestXmlString = New StringBuilder(requestXmlDoc.InnerXml)

            ' Free-text values go through SecurityElement.Escape, which turns <, >, &, quotes and
            ' apostrophes into entities so the text cannot break the XML structure.
            requestXmlString.Replace("@CustomerName", System.Security.SecurityElement.Escape(reqInfo.CustomerName))
            requestXmlString.Replace("@LocationName", System.Security.SecurityElement.Escape(reqInfo.LocationName))
            ' Enum values are sent by name using format G with underscores removed, so a member
            ' named A_B is sent as AB.
            requestXmlString.Replace("@ApacsMessageType", reqInfo.ApacsMessageType.ToString("G").Replace("_", String.Empty))
            ' Round-trip format o yields an ISO 8601 timestamp with fractional seconds and, when
            ' the Kind allows, an offset.
            requestXmlString.Replace("@Date", reqInfo.TransactionDate.ToString("o"))
            ' The amount is sent in minor units: 12.50 times 100 gives 1250. CULng rounds any
            ' remaining fraction to the nearest even whole number, so 12.345 becomes 1234, and a
            ' negative amount throws OverflowException.
            requestXmlString.Replace("@Amount", CULng(Decimal.Multiply(reqInfo.Amount, 100)).ToString())
            requestXmlString.Replace("@CurrencyCode", reqInfo.CurrencyCode.ToString("G").Replace("_", String.Empty))
            requestXmlString.Replace("@ClientReference", System.Security.SecurityElement.Escape(reqInfo.ClientReference))
            requestXmlString.Replace("@PAN", reqInfo.PAN)
            ' Expiry is sent as four digits, month then two-digit year, for example month 3 of a
            ' year ending in 27 gives 0327.
            requestXmlString.Replace("@ExpiryDate", String.Concat(reqInfo.ExpiryDate.ToString("MM"), reqInfo.ExpiryDate.ToString("yy")))

            ' Optional card fields use Nothing for absent; the placeholder is still replaced, with
            ' an empty string, so no @ marker reaches the service.
            If reqInfo.StartDate IsNot Nothing Then
                requestXmlString.Replace("@StartDate", String.Concat(reqInfo.StartDate.Value.ToString("MM"), reqInfo.StartDate.Value.ToString("yy")))
            Else
                requestXmlString.Replace("@StartDate", String.Empty)
            End If
            If reqInfo.IssueNumber IsNot Nothing Then
                requestXmlString.Replace("@IssueNumber", reqInfo.IssueNumber.Value.ToString())
            Else
                requestXmlString.Replace("@IssueNumber", String.Empty)
            End If

            ' Unlike the other enums, the scheme name keeps its word breaks by turning underscores
            ' into spaces, so A_B becomes A B.
            requestXmlString.Replace("@SchemeType", reqInfo.SchemeType.ToString("G").Replace("_", " "))

            If reqInfo.SecurityData IsNot Nothing Then
                requestXmlString.Replace("@SecurityData", reqInfo.SecurityData.Value.ToString())
            Else
                requestXmlString.Replace("@SecurityData", String.Empty)
            End If

            ' As with StartDate, IssueNumber and SecurityData, a Nothing value here sends an
            ' empty value.
            If Not IsNothing(reqInfo.AddressNumerics) Then
                requestXmlString.Replace("@AddressNumerics", reqInfo.AddressNumerics.ToString())
            Else
                requestXmlString.Replace("@AddressNumerics", String.Empty)
            End If
            If Not IsNothing(reqInfo.PostCodeNumerics) Then
                requestXmlString.Replace("@PostCodeNumerics", reqInfo.PostCodeNumerics.ToString())
            Else
                requestXmlString.Replace("@PostCodeNumerics", String.Empty)
            End If

            requestXmlString.Replace("@Version", reqInfo.Versions.ToString("G").Replace("_", String.Empty))

            Return requestXmlString.ToString()
        End Function

        ''' <summary>
        ''' Sends one transaction and translates the reply. The reply must be XML whose root is
        ''' NewDataSet in a single namespace, and every field below is optional, so a missing node
        ''' leaves the ResponseInfo default in place.
        ''' </summary>
        Public Function Request(ByRef reqInfo As RequestInfo) As ResponseInfo
            ' Create value for Declaring Callback function to validate the Server certificate
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateServerCertificateCallback)

            Dim responseXMLDoc As New XmlDocument()
            ' Builds the request, calls the service synchronously and parses the returned string;
            ' a reply that is not well-formed XML throws here before any field is read.
            responseXMLDoc.LoadXml(_PayserveThirdPartyObject.Request(GenerateRequestString(reqInfo)))

            Dim xnm As New XmlNamespaceManager(responseXMLDoc.NameTable)
            ' XPath 1.0 cannot match elements in a default namespace without a prefix, so ns is
            ' bound to whatever namespace the root element uses.
            xnm.AddNamespace("ns", responseXMLDoc.DocumentElement.NamespaceURI)

            Dim respInfo As New ResponseInfo()
            Dim responseNode As XmlNode

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:response/ns:response_code", xnm)
            If (responseNode IsNot Nothing) Then
                ' UShort.TryParse writes 0 when the text is not a whole number from 0 to 65535. VB
                ' passes the property through a temporary and writes it back, so the nested
                ' response object must already exist on a new ResponseInfo.
                UShort.TryParse(responseNode.InnerText.Trim(), respInfo.PayServeResponseObject.ResponseCode)
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:response/ns:message", xnm)
            If (responseNode IsNot Nothing) Then
                respInfo.PayServeResponseObject.ResponseMessage = responseNode.InnerText.Trim()
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:response/ns:transaction_ref", xnm)
            If (responseNode IsNot Nothing) Then
                respInfo.TransactionReference = responseNode.InnerText.Trim()
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:auth_response/ns:auth_code", xnm)
            If (responseNode IsNot Nothing) Then
                respInfo.AuthCode = responseNode.InnerText.Trim()
            End If

            ' The security code, address and postcode checks each have their own section with a
            ' code and a message, read the same way as the main response.
            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:security_code_result/ns:acquirer_response_code", xnm)
            If (responseNode IsNot Nothing) Then
                UShort.TryParse(responseNode.InnerText.Trim(), respInfo.SecurityCodeResultObject.ResponseCode)
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:security_code_result/ns:acquirer_response_message", xnm)
            If (responseNode IsNot Nothing) Then
                respInfo.SecurityCodeResultObject.ResponseMessage = responseNode.InnerText.Trim()
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:address_numerics_result/ns:acquirer_response_code", xnm)
            If (responseNode IsNot Nothing) Then
                UShort.TryParse(responseNode.InnerText.Trim(), respInfo.AddressNumericsResultObject.ResponseCode)
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:address_numerics_result/ns:acquirer_response_message", xnm)
            If (responseNode IsNot Nothing) Then
                respInfo.AddressNumericsResultObject.ResponseMessage = responseNode.InnerText.Trim()
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:postcode_numerics_result/ns:acquirer_response_code", xnm)
            If (responseNode IsNot Nothing) Then
                UShort.TryParse(responseNode.InnerText.Trim(), respInfo.PostcodeNumericsResultObject.ResponseCode)
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:postcode_numerics_result/ns:acquirer_response_message", xnm)
            If (responseNode IsNot Nothing) Then
                respInfo.PostcodeNumericsResultObject.ResponseMessage = responseNode.InnerText.Trim()
            End If

            responseNode = responseXMLDoc.SelectSingleNode("/ns:NewDataSet/ns:terminal/ns:id", xnm)
            If (responseNode IsNot Nothing) Then
                ' A terminal id that is not a valid Integer leaves TerminalId as 0.
                Integer.TryParse(responseNode.InnerText.Trim(), respInfo.TerminalId)
            End If

            Return respInfo

        End Function


        ''' <summary>
        ''' Receives the framework's verdict in sslPolicyErrors; a name mismatch, chain error or
        ''' missing certificate makes it non-zero and rejects the connection.
        ''' </summary>
        Private Function ValidateServerCertificateCallback(ByVal sender As System.Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            ' Accept the server certificate only when it passes standard validation.
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
        End Function

    End Class

End Namespace
