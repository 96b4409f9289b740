' Carries the result of a scratch card permit edit as ErrorCode and ErrorMessage strings, with no
' logic beyond storage.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Services.Description

<XmlRoot("EditViewScratchCardPermitResponseInfo")> _
Public Class EditViewScratchCardPermitResponseInfo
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
    ''' <summary>
    ''' Both values start as empty strings, so their elements are written even when nothing sets
    ''' them. XmlSerializer would leave out a Nothing string.
    ''' </summary>
    Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
