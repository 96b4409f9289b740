' Mirrors the two error fields of GenerateEventResponseInfo but has no constructor, so ErrorCode
' and ErrorMessage stay Nothing until set, and XmlSerializer then leaves their elements out.
Imports System.Xml

Imports System.Xml.Serialization

<XmlRoot("payPCNResponseInfo")> _
Public Class payPCNResponseInfo
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    Private _ErrorCode As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
    Private _ErrorMessage As String

End Class
