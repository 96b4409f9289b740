' Carries the renewal outcome as an error code and message, both text.
Imports System.Xml.Serialization

<XmlRoot("RenewPermitResponseInfo")> Public Class RenewPermitResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
        Set(ByVal value As String)
            Me._ErrorCode = value
        End Set
        Get
            Return Me._ErrorCode
        End Get
    End Property
    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
        Set(ByVal value As String)
            Me._ErrorMessage = value
        End Set
        Get
            Return Me._ErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Both start as empty strings, so a response that nothing else fills serializes with empty
    ''' ErrorCode and ErrorMessage elements.
    ''' </summary>
    Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub
End Class
