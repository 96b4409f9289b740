Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System
Imports System.Xml.Serialization

''' <summary>
''' Exposes the Pay PCN operation, delegating the work to torriZa.BO.BO_Ticket and returning its
''' error fields.
''' </summary>
<WebService(Description:="This web service contains the functions to perform the Pay PCN action.", Namespace:="http://www.ParkingSvc.example/")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class PayPCN
	Inherits System.Web.Services.WebService

	<WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Pay PCN action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
	Public Function payPCN(ByVal objRequest As payPCNRequestInfo) As payPCNResponseInfo
		Dim objResponse As payPCNResponseInfo = New payPCNResponseInfo
		' Using disposes the business object when the block ends, whether the call returns
		' normally or the Catch below has handled an exception.
		Using objBo As torriZa.BO.BO_Ticket = New torriZa.BO.BO_Ticket
			With objBo
				.payPCNRequestInfo = objRequest
				Try
					'Call BO Method to PayPCN
					.payPCN()
					' Only the error code and message from the object's response are passed back.
					objResponse.ErrorCode = objBo.payPCNResponseInfo.ErrorCode
					objResponse.ErrorMessage = objBo.payPCNResponseInfo.ErrorMessage
				Catch exp As Exception
					' Exceptions become a normal response: the Visual Basic error number as text
					' and the exception message.
					objResponse.ErrorCode = Err.Number
					objResponse.ErrorMessage = exp.Message
				End Try

			End With
		End Using
		Return objResponse
	End Function
End Class
