Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Exposes one SOAP operation that passes its request to
''' torriZa.BO.BO_Ticket.VehicleMarkedForRemoval and returns only the resulting error code and
''' message.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), WebService(Description:="This web service contains the function to Cancel existing Ticket.", Namespace:="http://www.ParkingSvc.example/"), WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class VehicleMarkedForRemoval
	Inherits System.Web.Services.WebService

	<WebMethod(Description:="Receives RequestInfo class object who contains required information to VehicleMarkedForRemoval for the ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
   Public Function VehicleMarkedForRemoval(ByVal objRequest As VehicleMarkedForRemovalRequestInfo) As VehicleMarkedForRemovalResponseInfo
		Dim objResponse As VehicleMarkedForRemovalResponseInfo = New VehicleMarkedForRemovalResponseInfo
		' Created fresh per call; the request and response objects are never shared between calls.
		Dim objBo As torriZa.BO.BO_Ticket = New torriZa.BO.BO_Ticket

		With objBo
			'Set request object to BO.
			.VehicleMarkedForRemovalRequestInfo = objRequest
			Try
				' The method takes no arguments, so the request has to be set on the object first.
				.VehicleMarkedForRemoval()
				' Inside the With block the leading dot reads the response from this same object.
				objResponse.ErrorCode = .VehicleMarkedForRemovalResponseInfo.ErrorCode
				objResponse.ErrorMessage = .VehicleMarkedForRemovalResponseInfo.ErrorMessage

			Catch exp As Exception
				' On any exception the caller still gets a normal response, with the Visual Basic
				' error number converted to text and the exception message.
				objResponse.ErrorCode = Err.Number
				objResponse.ErrorMessage = exp.Message
			End Try
		End With
		' Clearing the reference does not call Dispose on the object.
		objBo = Nothing

		' Return back response.
		Return objResponse
	End Function
End Class

<XmlRoot("VehicleMarkedForRemovalResponseInfo")> Public Class VehicleMarkedForRemovalResponseInfo
	Private _ErrorCode As String
	Private _ErrorMessage As String

	<XmlElement("ErrorCode")> Public Property ErrorCode() As String
		Get
			Return _ErrorCode
		End Get
		Set(ByVal Value As String)
			_ErrorCode = Value
		End Set
	End Property

	<XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
		Get
			Return _ErrorMessage
		End Get
		Set(ByVal Value As String)
			_ErrorMessage = Value
		End Set
	End Property

	''' <summary>
	''' Both fields start as empty strings, so XmlSerializer writes both elements even if they are
	''' never filled, where Nothing strings would be left out.
	''' </summary>
	Public Sub New()
		ErrorCode = ""
		ErrorMessage = ""
	End Sub

End Class

''' <summary>
''' Eleven request fields arrive as XML elements named by each XmlElement attribute; the element
''' names are case-sensitive.
''' </summary>
<XmlRoot("VehicleMarkedForRemovalRequestInfo")> Public Class VehicleMarkedForRemovalRequestInfo
	Private _intTicketID As Integer
	Private _intAttendantID As Integer
	Private _intReasonID As Integer
	Private _strNotes As String
	Private _dtEventDateTime As Date
	Private _intStageID As Integer
	''' <summary>
	''' Decimal keeps the additional charge as an exact base-10 amount; like the Integer fields it
	''' reads as 0 when its element is missing.
	''' </summary>
	Private _monAdditionalCharge As Decimal
	''' <summary>
	''' Strings such as this one stay Nothing when their element is absent, unlike the value-type
	''' fields.
	''' </summary>
	Private _nvVSRCode As String
	''' <summary>
	''' intAssignedPound and intAssignedEnforcementVehicle are plain Integers, so 0 stands for both
	''' an absent element and a sent 0.
	''' </summary>
	Private _intAssignedPound As Integer
	Private _intAssignedEnforcementVehicle As Integer
	Private _nvLocaleID As String

	<XmlElement("intAssignedEnforcementVehicle")> Public Property intAssignedEnforcementVehicle() As Integer
		Get
			Return _intAssignedEnforcementVehicle
		End Get
		Set(ByVal value As Integer)
			_intAssignedEnforcementVehicle = value
		End Set
	End Property
	<XmlElement("intAssignedPound")> Public Property intAssignedPound() As Integer
		Get
			Return _intAssignedPound
		End Get
		Set(ByVal value As Integer)
			_intAssignedPound = value
		End Set
	End Property
	<XmlElement("nvVSRCode")> Public Property nvVSRCode() As String
		Get
			Return _nvVSRCode
		End Get
		Set(ByVal value As String)
			_nvVSRCode = value
		End Set
	End Property
	<XmlElement("monAdditionalCharge")> Public Property monAdditionalCharge() As Decimal
		Get
			Return _monAdditionalCharge
		End Get
		Set(ByVal value As Decimal)
			_monAdditionalCharge = value
		End Set
	End Property
	<XmlElement("intTicketID")> Public Property intTicketID() As Integer
		Get
			Return _intTicketID
		End Get
		Set(ByVal Value As Integer)
			_intTicketID = Value
		End Set
	End Property

	<XmlElement("intAttendantID")> Public Property intAttendantID() As Integer
		Get
			Return _intAttendantID
		End Get
		Set(ByVal Value As Integer)
			_intAttendantID = Value
		End Set
	End Property

	<XmlElement("intReasonID")> Public Property intReasonID() As Integer
		Get
			Return _intReasonID
		End Get
		Set(ByVal Value As Integer)
			_intReasonID = Value
		End Set
	End Property

	<XmlElement("strNotes")> Public Property strNotes() As String
		Get
			Return _strNotes
		End Get
		Set(ByVal Value As String)
			_strNotes = Value
		End Set
	End Property

	<XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
		Get
			Return _dtEventDateTime
		End Get
		Set(ByVal Value As Date)
			_dtEventDateTime = Value
		End Set
	End Property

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
   ''' XmlSerializer needs a public parameterless constructor to build this type from the incoming
   ''' XML.
   ''' </summary>
   Public Sub New()
   End Sub

End Class
