Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Exposes one SOAP operation that hands beat data to torriZa.BO.BO_Map and reports back only its
''' error code and message.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), WebService(Description:="This web service contains the function for Import Beat XML.", Namespace:="http://www.ParkingSvc.example/"), WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class ImportBeatXML
	Inherits System.Web.Services.WebService

	<WebMethod(Description:="Web service method to perform Import Beat XML , that Receives RequestInfo class object who contains required information to peform Import Beat XML,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
	Public Function ImportBeatXML(ByVal objRequest As ImportBeatXMLRequestInfo) As ImportBeatXMLResponseInfo
		Dim objResponse As ImportBeatXMLResponseInfo = New ImportBeatXMLResponseInfo
		' Both objects are local to the call, so concurrent requests share no state here.
		Dim objBo As torriZa.BO.BO_Map = New torriZa.BO.BO_Map
		With objBo
			' ImportBeatXML takes no arguments, so the request must be assigned before the call.
			.ImportBeatXMLRequestInfo = objRequest
			Try
				'Call BO Method to ImportBeatXML
				.ImportBeatXML()
				' The caller gets only the two error fields from the object's response.
				objResponse.ErrorCode = objBo.ImportBeatXMLResponseInfo.ErrorCode
				objResponse.ErrorMessage = objBo.ImportBeatXMLResponseInfo.ErrorMessage
			Catch exp As Exception
				' A thrown exception is turned into a normal response carrying the Visual Basic
				' error number as text and the exception message, so the client sees no SOAP
				' fault.
				objResponse.ErrorCode = Err.Number
				objResponse.ErrorMessage = exp.Message

			End Try

		End With
		objBo = Nothing
		Return objResponse
	End Function
End Class

<XmlRoot("ImportBeatXMLResponseInfo")> Public Class ImportBeatXMLResponseInfo
	Private _ErrorCode As String
	Private _ErrorMessage As String

	'Declare them as XmlElements
	<XmlElement("ErrorCode")> Public Property ErrorCode() As String
		Get
			Return _ErrorCode
		End Get
		Set(ByVal Value As String)
			_ErrorCode = Value
		End Set
	End Property

	'Declare them as Xmlelements
	<XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
		Get
			Return _ErrorMessage
		End Get
		Set(ByVal Value As String)
			_ErrorMessage = Value
		End Set
	End Property

	''' <summary>
	''' Starting with empty strings rather than Nothing means a response that is never filled still
	''' writes both elements, since XmlSerializer leaves out Nothing strings.
	''' </summary>
	Public Sub New()
		ErrorCode = ""
		ErrorMessage = ""
	End Sub
End Class

''' <summary>
''' The root element name is ImportBeatXML, not the class name as in the other request types.
''' </summary>
<XmlRoot("ImportBeatXML")> Public Class ImportBeatXMLRequestInfo 
	Private _nvBeatGroup As String
	Private _nvBeatName As String
	Private _nvBeatStreet As String
	''' <summary>
	''' Latitude and longitude are Doubles, so a missing element reads as 0 and cannot be told apart
	''' from a real 0 coordinate.
	''' </summary>
	Private _FloatLat As Double
	Private _FloatLong As Double

	<XmlElement("nvBeatGroup")> Public Property nvBeatGroup() As String
		Get
			Return _nvBeatGroup
		End Get
		Set(ByVal value As String)
			_nvBeatGroup = value
		End Set
	End Property


	<XmlElement("nvBeatName")> Public Property nvBeatName() As String
		Get
			Return _nvBeatName
		End Get
		Set(ByVal value As String)
			_nvBeatName = value
		End Set
	End Property

	<XmlElement("nvBeatStreet")> Public Property nvBeatStreet() As String
		Get
			Return _nvBeatStreet
		End Get
		Set(ByVal value As String)
			_nvBeatStreet = value
		End Set
	End Property

	<XmlElement("FloatLat")> Public Property FloatLat() As Double
		Get
			Return _FloatLat
		End Get
		Set(ByVal value As Double)
			_FloatLat = value
		End Set
	End Property

	<XmlElement("FloatLong")> Public Property FloatLong() As Double
		Get
			Return _FloatLong
		End Get
		Set(ByVal value As Double)
			_FloatLong = value
		End Set
	End Property
End Class
