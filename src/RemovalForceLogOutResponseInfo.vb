' Carries the force-logout result back as ErrorCode and ErrorMessage strings.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Services.Description

<XmlRoot("RemovalForceLogOutResponseInfo")> _
Public Class RemovalForceLogOutResponseInfo
    ''' <summary>
    ''' With no constructor, both fields start as Nothing. XmlSerializer writes no element for a
    ''' Nothing string, so a value left unset is simply absent from the reply.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(ByVal Value As String)
            Me._ErrorCode = Value
        End Set
    End Property
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set(ByVal Value As String)
            Me._ErrorMessage = Value
        End Set
    End Property
End Class
