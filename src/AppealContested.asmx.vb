Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Exposes a single SOAP operation whose work is done by torriZa.BO.BO_Ticket; the service only
''' moves the request in and the error fields out.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Description:="This web service contains the functions for Appeal Contensted operation.", Namespace:="http://www.ParkingSvc.example/")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AppealContested
	Inherits System.Web.Services.WebService

	<WebMethod(Description:="Receives RequestInfo class object which contains required information to perform Appeal Contensted for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
   Public Function AppealContested(ByVal objRequest As AppealContestedRequestInfo) As AppealContestedResponseInfo
		' A new response and business object are created on every call, so nothing is kept between
		' requests.
		Dim objResponse As AppealContestedResponseInfo = New AppealContestedResponseInfo
		Dim objBo As torriZa.BO.BO_Ticket = New torriZa.BO.BO_Ticket

		With objBo
			'Set request object to BO.
			.AppealContestedRequestInfo = objRequest
			Try
				' AppealContested takes no arguments, so the request has to be on the object
				' before it is called.
				.AppealContested()
				' Only ErrorCode and ErrorMessage are copied from the object's own response;
				' nothing else it holds reaches the caller.
				objResponse.ErrorCode = objBo.AppealContestedResponseInfo.ErrorCode
				objResponse.ErrorMessage = objBo.AppealContestedResponseInfo.ErrorMessage
			Catch exp As Exception
				' Any exception is returned as an ordinary response instead of a SOAP fault:
				' Err.Number, which a Visual Basic Catch block sets from the caught exception, is
				' converted to text for ErrorCode.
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

''' <summary>
''' XmlSerializer maps each property to the element named in its XmlElement attribute, so the
''' attribute text, not the property name, is the wire contract.
''' </summary>
<XmlRoot("AppealContestedRequestInfo")> Public Class AppealContestedRequestInfo
	''' <summary>
	''' Exposed as element intAttendantId with a lower-case d; XML names are case-sensitive, so
	''' callers must send that exact spelling.
	''' </summary>
	Private _intAttendantID As Integer
	Private _intTicketID As Integer
	Private _intStageID As String
	''' <summary>
	''' Value types such as this Date and the Integer fields keep their defaults when an element is
	''' absent from the request.
	''' </summary>
	Private _dtEventDateTime As Date
	Private _strNotes As String
	Private _intReasonID As Integer

	' Declare them as XmlElements.
	<XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
		Get
			Return _intAttendantID
		End Get
		Set(ByVal Value As Integer)
			_intAttendantID = Value
		End Set
	End Property
	' Declare them as XmlElements.
	<XmlElement("intTicketID")> Public Property intTicketID() As Integer
		Get
			Return _intTicketID
		End Get
		Set(ByVal Value As Integer)
			_intTicketID = Value
		End Set
	End Property
	' Declare them as XmlElements.
	<XmlElement("intStageID")> Public Property intStageID() As Integer
		Get
			Return _intStageID
		End Get
		Set(ByVal Value As Integer)
			_intStageID = Value
		End Set
	End Property
	' Declare them as XmlElements.
	<XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
		Get
			Return _dtEventDateTime
		End Get
		Set(ByVal Value As Date)
			_dtEventDateTime = Value
		End Set
	End Property
	' Declare them as XmlElements.
	<XmlElement("strNotes")> Public Property strNotes() As String
		Get
			Return _strNotes
		End Get
		Set(ByVal Value As String)
			_strNotes = Value
		End Set
	End Property

	' Declare them as XmlElements.
	<XmlElement("intReasonID")> Public Property intReasonID() As Integer
		Get
			Return _intReasonID
		End Get
		Set(ByVal Value As Integer)
			_intReasonID = Value
		End Set
	End Property

End Class

''' <summary>
''' Without a constructor both fields start as Nothing, but the service method assigns both in each
''' branch before returning it.
''' </summary>
<XmlRoot("AppealContestedResponseInfo")> Public Class AppealContestedResponseInfo
	Private _ErrorCode As String
	Private _ErrorMessage As String

	' Declare them as XmlElements.
	<XmlElement("ErrorCode")> Public Property ErrorCode() As String
		Get
			Return _ErrorCode
		End Get
		Set(ByVal Value As String)
			_ErrorCode = Value
		End Set
	End Property
	' Declare them as XmlElements.
	<XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
		Get
			Return _ErrorMessage
		End Get
		Set(ByVal Value As String)
			_ErrorMessage = Value
		End Set
	End Property

End Class
