#Region " Imports "

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Imports torriZa.BO

#End Region

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Return Scratch Card Books.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ReturnScratchCardBooks
    Inherits System.Web.Services.WebService


    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Return Scratch Card Books,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function ReturnScratchCardBooks(ByVal objRequest As ReturnScratchCardBooksRequestInfo) As ReturnScratchCardBooksResponseInfo


        ' The constructor gives this fresh response empty strings. This object is what gets
        ' returned, with the error filled in, if ReturnScratchCardBooks throws.
        Dim objResponse As New ReturnScratchCardBooksResponseInfo
        Dim objPermit As New BO_Permit


        With objPermit
            ' ReturnScratchCardBooks takes no arguments, so the request is handed over through
            ' this property first.
            .ReturnScratchCardBooksRequestInfo = objRequest
            Try
                .ReturnScratchCardBooks()
                ' Here the business object's own response instance is returned, not a copy of its
                ' two fields. Whatever that instance holds, including Nothing, is what the caller
                ' receives.
                objResponse = objPermit.ReturnScratchCardBooksResponseInfo
            Catch ex As Exception
                ' Err.Number becomes the error code, stored as text, alongside the exception's
                ' message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With


        Return objResponse

    End Function

End Class

''' <summary>
''' Its constructor sets both fields to empty strings, so they serialize as empty elements rather
''' than being omitted.
''' </summary>
<XmlRoot("ReturnScratchCardBooksResponseInfo")> Public Class ReturnScratchCardBooksResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
