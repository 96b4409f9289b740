Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' The namespace here is in lower case; XML namespaces are case-sensitive, so this service's
''' messages use a different namespace from the services whose namespace uses mixed case.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), WebService(Description:="This web service contains the function to perform Vehicle received at pound.", Namespace:="http://www.parkingsvc.example/"), WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class VehicleReceived
	Inherits System.Web.Services.WebService

	''' <summary>
	''' The web method is named Received, so that is the SOAP operation name, while the business
	''' object call inside is VehicleReceived.
	''' </summary>
	<WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Vehicle Received At Pound,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
   Public Function Received(ByVal objRequest As VehicleReceivedRequestInfo) As VehicleReceivedResponseInfo
		Dim objResponse As VehicleReceivedResponseInfo = New VehicleReceivedResponseInfo
		' A new business object per call; it holds this request and its response.
		Dim objBo As torriZa.BO.BO_Ticket = New torriZa.BO.BO_Ticket
		With objBo
			' VehicleReceived takes no arguments, so the request is set on the object before the
			' Try.
			.VehicleReceivedRequestInfo = objRequest
			Try
				.VehicleReceived()
				' Only ErrorCode and ErrorMessage from the object's response reach the caller.
				objResponse.ErrorCode = objBo.VehicleReceivedResponseInfo.ErrorCode
				objResponse.ErrorMessage = objBo.VehicleReceivedResponseInfo.ErrorMessage
			Catch exp As Exception
				' Exceptions are returned as a normal response rather than a SOAP fault, with the
				' Visual Basic error number as text.
				objResponse.ErrorCode = Err.Number
				objResponse.ErrorMessage = exp.Message
			End Try
		End With
		' Only drops the reference; Dispose is not called.
		objBo = Nothing
		Return objResponse
	End Function

End Class

''' <summary>
''' The root element name is VehiclereceivedRequestInfo with a lower-case r, which differs from the
''' class name in case.
''' </summary>
<XmlRoot("VehiclereceivedRequestInfo")> Public Class VehicleReceivedRequestInfo
	Private _intTicketID As Integer
	Private _intAttendantID As Integer
	Private _intReasonID As Integer
	Private _strNotes As String
	Private _dtEventDateTime As Date
	Private _intStageID As Integer
	''' <summary>
	''' nvVSRName and nvLocaleID are strings and stay Nothing when their elements are absent, while
	''' the Integer and Date fields take their defaults.
	''' </summary>
	Private _nvVSRName As String
	Private _nvLocaleID As String

	<XmlElement("nvVSRName")> Public Property nvVSRName() As String
		Get
			Return _nvVSRName
		End Get
		Set(ByVal value As String)
			_nvVSRName = value
		End Set
	End Property
	'Declare them as Xmlelements
	<XmlElement("intTicketID")> Public Property intTicketID() As Integer
		Get
			Return _intTicketID
		End Get
		Set(ByVal Value As Integer)
			_intTicketID = Value
		End Set
	End Property

	'Declare them as Xmlelements
	<XmlElement("intAttendantID")> Public Property intAttendantID() As Integer
		Get
			Return _intAttendantID
		End Get
		Set(ByVal Value As Integer)
			_intAttendantID = Value
		End Set
	End Property

	'Declare them as Xmlelements
	<XmlElement("intReasonID")> Public Property intReasonID() As Integer
		Get
			Return _intReasonID
		End Get
		Set(ByVal Value As Integer)
			_intReasonID = Value
		End Set
	End Property

	'Declare them as Xmlelements
	<XmlElement("strNotes")> Public Property strNotes() As String
		Get
			Return _strNotes
		End Get
		Set(ByVal Value As String)
			_strNotes = Value
		End Set
	End Property

	'Declare them as Xmlelements
	<XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
		Get
			Return _dtEventDateTime
		End Get
		Set(ByVal Value As Date)
			_dtEventDateTime = Value
		End Set
	End Property

	'Declare them as Xmlelements
	<XmlElement("intStageID")> Public Property intStageID() As Integer
		Get
			Return _intStageID
		End Get
		Set(ByVal Value As Integer)
			_intStageID = Value
		End Set
	End Property


	<XmlElement("nvLocaleID")> Public Property nvLocaleID() As String
		Get
			Return _nvLocaleID
		End Get
		Set(ByVal Value As String)
			_nvLocaleID = Value
		End Set
	End Property

	''' <summary>
	''' Kept public and parameterless so XmlSerializer can create the type while reading a request.
	''' </summary>
	Public Sub New()

	End Sub
End Class


<XmlRoot("VehicleReceivedResponseInfo")> Public Class VehicleReceivedResponseInfo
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
	''' Both fields start as empty strings, so a response that is never filled still writes both
	''' elements instead of omitting them.
	''' </summary>
	Public Sub New()
		ErrorCode = ""
		ErrorMessage = ""

	End Sub
End Class
