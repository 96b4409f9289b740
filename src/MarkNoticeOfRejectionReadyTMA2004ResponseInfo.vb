' Carries the outcome of the action back to the caller as an error code and message, both text.
Imports System.Xml.Serialization

<XmlRoot("MarkNoticeOfRejectionReadyTMA2004ResponseInfo")> Public Class MarkNoticeOfRejectionReadyTMA2004ResponseInfo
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
    ''' Starting both values at an empty string makes the serializer write empty elements instead of
    ''' leaving them out, as it would for Nothing.
    ''' </summary>
    Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub
End Class
