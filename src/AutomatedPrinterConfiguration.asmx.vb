Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Exposes one SOAP method that runs the automated printer configuration through BO_Ticket and
''' reports the outcome as an error code and message.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.permits.example/", Description:="This web service contains the function to Automated Printer Configuration.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class AutomatedPrinterConfiguration
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Unlike AddCourtFile, this method returns a fresh response. It copies only the two error
    ''' fields from the business object's own response, which BO_Ticket is expected to fill during
    ''' AutomatedPrinterConfiguration. If that property is Nothing, the resulting exception is
    ''' caught below like any other.
    ''' </summary>
    <WebMethod(Description:="Web service method to perform AutomatedPrinterConfiguration , that Receives RequestInfo class object who contains required information to peform Automated Printer Configuration,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function AutomatedPrinterConfiguration(ByVal objRequest As AutomatedPrinterConfigurationRequestInfo) As AutomatedPrinterConfigurationResponseInfo
        Dim objResponse As New AutomatedPrinterConfigurationResponseInfo
        Dim _objAPC As New BO_Ticket
        _objAPC.AutomatedPrinterConfigurationRequestInfo = objRequest
        Try
            _objAPC.AutomatedPrinterConfiguration()
            objResponse.ErrorCode = _objAPC.AutomatedPrinterConfigurationResponseInfo.ErrorCode
            objResponse.ErrorMessage = _objAPC.AutomatedPrinterConfigurationResponseInfo.ErrorMessage
        Catch objException As Exception
            ' Err.Number, filled by Visual Basic from the caught exception, is stored as text.
            objResponse.ErrorCode = Err.Number
            objResponse.ErrorMessage = objException.Message
        End Try
        _objAPC = Nothing
        Return objResponse
    End Function
End Class

<XmlRoot("AutomatedPrinterConfigurationResponseInfo")> Public Class AutomatedPrinterConfigurationResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Empty defaults keep both elements present in the XML even before the method assigns any
    ''' value.
    ''' </summary>
    Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
