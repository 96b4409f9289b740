Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Calls a web method of the running program with SOAP over HTTP: the arguments are serialized with the
''' request classes of torriZa.dll, and the result is read back into the response class.
''' </summary>
Public Module Soap
    ''' <summary>
    ''' Call posts to this base followed by the service type's name and ".asmx", so a service type
    ''' named AddTicket is reached at BaseUrl &amp; "AddTicket.asmx".
    ''' </summary>
    Public Const BaseUrl As String = "http://127.0.0.1:8080/"

    ''' <summary>
    ''' A plain GET of a path relative to BaseUrl that returns the whole body as a string; WebClient
    ''' raises a WebException for an error status instead of returning the body.
    ''' </summary>
    Public Function Fetch(ByVal path As String) As String
        Using client As New WebClient()
            Return client.DownloadString(BaseUrl & path)
        End Using
    End Function

    ''' <summary>
    ''' Builds a SOAP 1.1 envelope with one child element per parameter of the named method, in
    ''' declaration order, posts it, and reads the first child of the "&lt;method&gt;Response"
    ''' element back into the method's return type. args must line up with the parameters by
    ''' position, and method must name a single public method of service.
    ''' </summary>
    Public Function [Call](ByVal service As Type, ByVal method As String, ByVal ParamArray args() As Object) As Object
        Dim info As MethodInfo = service.GetMethod(method)
        Dim attribute = CType(service.GetCustomAttributes(GetType(WebServiceAttribute), True).FirstOrDefault(), WebServiceAttribute)
        ' Without a WebService attribute the namespace is the tempuri default. The same ns is used
        ' for the wrapper element, every parameter element, the SOAPAction header and the response
        ' lookup, so all four always agree.
        Dim ns As String = If(attribute Is Nothing, "http://tempuri.org/", attribute.Namespace)
        Dim body As New Text.StringBuilder()
        Dim parameters = info.GetParameters()
        For i As Integer = 0 To parameters.Length - 1
            ' Mono names a parameter's element after its type's XmlRoot, where the type has one.
            Dim root = CType(parameters(i).ParameterType.GetCustomAttributes(GetType(XmlRootAttribute), False).FirstOrDefault(), XmlRootAttribute)
            ' An XmlRoot with an empty ElementName counts as no root, and the parameter's own name
            ' is used.
            body.Append(ToXml(args(i), parameters(i).ParameterType, If(root Is Nothing OrElse root.ElementName = "", parameters(i).Name, root.ElementName), ns))
        Next
        ' The envelope is built as text. This only works because ToXml leaves out the XML
        ' declaration of each parameter fragment.
        Dim envelope As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><" &
            method & " xmlns=""" & ns & """>" & body.ToString() & "</" & method & "></soap:Body></soap:Envelope>"
        Dim request = CType(WebRequest.Create(BaseUrl & service.Name & ".asmx"), HttpWebRequest)
        request.Method = "POST"
        ' The timeout is in milliseconds: 300000 ms is five minutes.
        request.Timeout = 300000
        request.ContentType = "text/xml; charset=utf-8"
        request.Headers.Add("SOAPAction", """" & ns & If(ns.EndsWith("/"), "", "/") & method & """")
        Dim bytes = Text.Encoding.UTF8.GetBytes(envelope)
        ' The body has to be written and the request stream closed before GetResponse sends the
        ' request.
        Using stream = request.GetRequestStream()
            stream.Write(bytes, 0, bytes.Length)
        End Using
        Dim answer As String
        Try
            Using response = request.GetResponse(), reader As New StreamReader(response.GetResponseStream())
                answer = reader.ReadToEnd()
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            Using reader As New StreamReader(ex.Response.GetResponseStream())
                Throw New Exception("SOAP call " & service.Name & "." & method & " failed: " & reader.ReadToEnd(), ex)
            End Using
        End Try
        Dim document As New XmlDocument()
        document.LoadXml(answer)
        Dim manager As New XmlNamespaceManager(document.NameTable)
        manager.AddNamespace("r", ns)
        ' The response element is found anywhere in the document, and its first child element is
        ' taken as the result without assuming that child's name.
        Dim result As XmlNode = document.SelectSingleNode("//r:" & method & "Response/*", manager)
        ' Void methods, and responses with no child under the response element, give Nothing.
        If result Is Nothing OrElse info.ReturnType Is GetType(Void) Then Return Nothing
        ' The root is overridden with the child's actual local name and ns, so the serializer
        ' accepts whatever element name the server chose for the result.
        Dim serializer As New XmlSerializer(info.ReturnType, New XmlRootAttribute(result.LocalName) With {.Namespace = ns})
        Using reader As New XmlNodeReader(result)
            Return serializer.Deserialize(reader)
        End Using
    End Function

    Private Function ToXml(ByVal value As Object, ByVal type As Type, ByVal name As String, ByVal ns As String) As String
        ' Serializes value as a single element named name in namespace ns, using type rather than
        ' value.GetType() so the element matches the declared parameter type.
        Dim serializer As New XmlSerializer(type, New XmlRootAttribute(name) With {.Namespace = ns})
        Dim settings As New XmlWriterSettings With {.OmitXmlDeclaration = True}
        Using text As New StringWriter()
            Using writer = XmlWriter.Create(text, settings)
                serializer.Serialize(writer, value)
            End Using
            Return text.ToString()
        End Using
    End Function
End Module
