#Region " Imports "

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Imports torriZa.BO

#End Region

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to assign Ticket to specific attendant.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AssignTicket
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Ticket assignment web service , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function assignObject(ByVal objRequest As assignObjectRequestInfo) As assignObjectResponseInfo
        ' The constructor sets both fields of the new response to empty strings. Both fields are
        ' then overwritten on either path below: from the business object after a normal run, or
        ' from the exception when one is thrown.
        Dim objResponse As New assignObjectResponseInfo
        Dim BO_assign As New BO_Object
        With BO_assign
            ' assign takes no arguments, so the request has to be attached to the business object
            ' before it is called.
            .assignObjectRequestInfo = objRequest
            Try
                .assign()
                ' Only ErrorCode and ErrorMessage are copied from the business object's response
                ' into the reply.
                objResponse.ErrorCode = BO_assign.assignObjectResponseInfo.ErrorCode
                objResponse.ErrorMessage = BO_assign.assignObjectResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is the Visual Basic error number tied to the caught exception. It is
                ' stored as text in the string ErrorCode, next to the exception's own message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function
End Class
''' <summary>
''' The reply's XML shape is two string elements, ErrorCode and ErrorMessage, under an
''' assignObjectResponseInfo root.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("assignObjectResponseInfo")> _
Public Class assignObjectResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
    ''' <summary>
    ''' XmlSerializer needs a parameterless constructor. This one also starts both fields as empty
    ''' strings, so they serialize as empty elements rather than being left out.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
