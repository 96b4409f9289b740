' Exposes one web method that passes an organisation ID and attendant ID to a business object,
' which generates a permit number, and returns that object's response. The request and response
' classes are serialized as XML with fixed element names. Any exception thrown while generating is
' caught and sent back as an ErrorCode and ErrorMessage pair instead of a SOAP fault.
Imports System.Web.Services

<System.Xml.Serialization.XmlRootAttribute("AutoGeneratePermitNumberResponseInfo")>
Public Class AutoGeneratePermitNumberResponseInfo
    ''' <summary>
    ''' Empty strings rather than Nothing make the serializer write both error elements even when
    ''' the call succeeds; strPermitNumber stays Nothing until it is filled.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode As String
    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage As String

    <System.Xml.Serialization.XmlElementAttribute("strPermitNumber")>
    Public Property strPermitNumber As String
End Class

<System.Xml.Serialization.XmlRootAttribute("AutoGeneratePermitNumberRequestInfo")>
Public Class AutoGeneratePermitNumberRequestInfo
    <System.Xml.Serialization.XmlElementAttribute("intOrganisationID")>
    Public Property intOrganisationID As Integer

    <System.Xml.Serialization.XmlElementAttribute("intAttendantId")>
    Public Property intAttendantId As Integer
End Class


<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/",
    Description:="This web service contains the function to auto generate permit number for the organisation's pattern.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class AutoGeneratePermitNumber
    Inherits System.Web.Services.WebService


    <WebMethod(Description:="Receives RequestInfo class object who contains required information to generate permit number,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage and for successful it will also return the permitn number generated")>
    Public Function AutoGeneratePermitNumberToClient(ByVal objRequest As AutoGeneratePermitNumberRequestInfo) As AutoGeneratePermitNumberResponseInfo

        Dim objBO_Permit As New torriZa.BO.BO_Permit
        Dim objResponse As New AutoGeneratePermitNumberResponseInfo

        Try
            ' The request is set, generation is run, and only then is the response read back.
            objBO_Permit.AutoGeneratePermitNumberRequestInfo = objRequest
            objBO_Permit.AutoGeneratePermitNumber()
            ' On success the response constructed above is discarded for the business object's
            ' own, so if that property is Nothing the method returns Nothing.
            objResponse = objBO_Permit.AutoGeneratePermitNumberResponseInfo

        Catch ex As Exception
            ' Inside a Catch, Err is filled from the caught exception, so the code is that
            ' exception's number as text.
            objResponse.ErrorCode = CStr(Err.Number)
            objResponse.ErrorMessage = ex.Message
        End Try
        objBO_Permit = Nothing

        Return objResponse

    End Function

End Class
