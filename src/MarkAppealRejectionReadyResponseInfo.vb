' Response returned by the appeal-rejection service. Only the error code and message are carried,
' and the web method copies them from the business object's own response.
Imports System.Xml.Serialization
<XmlRoot("MarkAppealRejectionReadyResponseInfo")>
Public Class MarkAppealRejectionReadyResponseInfo
    ''' <summary>
    ''' Empty strings make "no error" the starting state before any copy takes place.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
    Private _ErrorCode As String
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property
    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
