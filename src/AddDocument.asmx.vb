Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports torriZa.BO

<System.Web.Services.WebServiceAttribute(Namespace:="http://www.torriza.example/", Description:="This web service contains the function to add the Document for selected ticket.")> <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AddDocument
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Exposed as the SOAP operation dq. The request is handed to a new BO_Object, whose
    ''' AddDocument does the work. The reply copies only the error code and message, so success and
    ''' failure share one response shape.
    ''' </summary>
    <WebMethod(Description:="AddDocument Web service method to add Documentgraph for selected ticket , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function dq(ByVal objRequest As addDocumentRequestInfo) As addDocumentResponseInfo
        Dim objResponse As New addDocumentResponseInfo
        ' Instantiate Object of DAC.
        Dim objBO As New BO_Object
        With objBO
            ' Assigned before the call because AddDocument takes no arguments, so the request
            ' reaches it only through this property.
            .AddDocumentRequestInfo = objRequest
            Try
                ' Call function.
                .AddDocument()

                ' Reached only when AddDocument returns without throwing; both values are whatever
                ' the business object left in its own response object.
                objResponse.ErrorCode = objBO.AddDocumentResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO.AddDocumentResponseInfo.ErrorMessage
            Catch ex As Exception
                'Returns errorCode and ErrorMessage.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' Clearing the reference does not affect objResponse, which already holds its own copies
        ' of the two values.
        objBO = Nothing
        ' Return the ResponseInfo class object.
        Return objResponse

    End Function

End Class

<XmlRoot("addDocumentResponseInfo")> _
Public Class addDocumentResponseInfo

#Region "  Class Level Variables  "

    ' Private members must be lower case, while
    ' public variables must be in uppercase.
    Private _ErrorCode As String
    Private _ErrorMessage As String

#End Region
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Both fields start as empty strings, so a response built here serializes ErrorCode and
    ''' ErrorMessage as empty elements rather than leaving them out, as XmlSerializer does for
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class
