' Exposes one SOAP operation that passes a print-job request to BO_Ticket and reports back only an
' error code and message. The request object is assigned to the business object before its
' PrintJobMonitor method runs. The outcome is then read from that object's
' PrintJobMonitorResponseInfo. Any exception becomes a response carrying the VB error number and
' the exception text.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' This web service contains the function for Print Job Monitor.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.parkingservice.example/",
    Description:="This web service contains the function for Print Job Monitor.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class PrintJobMonitor
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Web service method to perform Print Job Monitor , that Receives RequestInfo class object
    ''' who contains required information to peform Print Job Monitor,In return it will send ResponseInfo class object which will tell
    ''' whether an operation is successfull ,if not it will return errorCode and errorMessage.
    ''' </summary>
    ''' <param name="objRequest">Takes PrintJobMonitorRequestInfo as input.</param>
    <WebMethod(Description:="Web service method to perform Print Job Monitor , that Receives RequestInfo class object who contains required information to peform Print Job Monitor,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function PrintJobMonitor(ByVal objRequest As PrintJobMonitorRequestInfo) As PrintJobMonitorResponseInfo

        Dim objResponse As New PrintJobMonitorResponseInfo()
        Dim objBO As New BO_Ticket()

        With objBO
            ' The call below takes no arguments, so the request reaches it only through this
            ' property, which has to be assigned first.
            .PrintJobMonitorRequestInfo = objRequest
            Try
                .PrintJobMonitor()
                ' Only the two fields are copied into the local response, so objResponse stays a
                ' separate object from the one held by BO_Ticket.
                objResponse.ErrorCode = objBO.PrintJobMonitorResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO.PrintJobMonitorResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is the VB runtime's error number for the caught exception; assigning
                ' it to the String property stores its text form.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With

        objBO = Nothing
        Return objResponse
    End Function
End Class

<System.Xml.Serialization.XmlRoot("PrintJobMonitorResponseInfo")>
Public Class PrintJobMonitorResponseInfo
    Private _ErrorCode As String
    <System.Xml.Serialization.XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(ByVal value As String)
            Me._ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <System.Xml.Serialization.XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set(ByVal value As String)
            Me._ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Both fields start as empty strings, so a response whose values are never set serializes
    ''' empty elements rather than omitting them.
    ''' </summary>
    Public Sub New()

        ErrorCode = ""
        ErrorMessage = ""

    End Sub
End Class

''' <summary>
''' The root element name is PrintJobMonitor, not the class name, so request XML must be tagged that
''' way.
''' </summary>
<System.Xml.Serialization.XmlRoot("PrintJobMonitor")>
Public Class PrintJobMonitorRequestInfo

    Private _nvPrinterName As String
    <System.Xml.Serialization.XmlElement("nvPrinterName")>
    Public Property nvPrinterName() As String
        Get
            Return Me._nvPrinterName
        End Get
        Set(ByVal value As String)
            Me._nvPrinterName = value
        End Set
    End Property

    Private _nvPrintJobMonitorIDs As String
    <System.Xml.Serialization.XmlElement("nvPrintJobMonitorIDs")>
    Public Property nvPrintJobMonitorIDs() As String
        Get
            Return Me._nvPrintJobMonitorIDs
        End Get
        Set(ByVal value As String)
            Me._nvPrintJobMonitorIDs = value
        End Set
    End Property

    Private _OperationName As String
    <System.Xml.Serialization.XmlElement("OperationName")>
    Public Property OperationName() As String
        Get
            Return Me._OperationName
        End Get
        Set(ByVal value As String)
            Me._OperationName = value
        End Set
    End Property

    Private _intOrganisationID As Integer
    ''' <summary>
    ''' Spelled Organisation here, while BO_Location uses intOrganizationId; the request XML must
    ''' match this element spelling exactly.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intOrganisationID")>
    Public Property intOrganisationID() As Integer
        Get
            Return Me._intOrganisationID
        End Get
        Set(ByVal value As Integer)
            Me._intOrganisationID = value
        End Set
    End Property

    Private _nvLocaleID As String
    <System.Xml.Serialization.XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set(ByVal value As String)
            Me._nvLocaleID = value
        End Set
    End Property
End Class
