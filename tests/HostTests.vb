Imports System.Web.Services

''' <summary>
''' Checks the program's web services through the same SOAP host the other tests call.
''' </summary>
Public Class HostTests

    <Fact>
    Public Sub HelloWorldAnswersOverSoap()
        ' HelloWorld on ForeignVehicle confirms a round trip through the host.
        Assert.Equal("Hello World", Soap.Call(GetType(torriZa.ForeignVehicle), "HelloWorld"))
    End Sub

    <Fact>
    Public Sub EveryWebServiceIsServed()
        ' Reflection collects every WebService subclass in the services' assembly. The base type
        ' is left out, and at least 196 must be found.
        Dim services = GetType(torriZa.ForeignVehicle).Assembly.GetTypes().Where(Function(t) GetType(WebService).IsAssignableFrom(t) AndAlso t IsNot GetType(WebService)).ToList()
        Assert.True(services.Count >= 196)
        For Each service In services
            Dim wsdl As String = Soap.Fetch(service.Name & ".asmx?wsdl")
            Assert.True(wsdl.Contains("wsdl:definitions"), service.FullName)
            ' Each method marked WebMethod must appear as name="..." in its service's fetched
            ' WSDL.
            For Each method In service.GetMethods().Where(Function(m) m.GetCustomAttributes(GetType(WebMethodAttribute), False).Any())
                Assert.True(wsdl.Contains("name=""" & method.Name & """"), service.FullName & "." & method.Name)
            Next
        Next
    End Sub

End Class
