' Carries the result of the owner-address change back to the caller as two strings, ErrorCode and
' ErrorMessage, with no logic beyond storage.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Services.Description

<XmlRoot("ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo")> _
Public Class ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo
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
    ''' Both values start as empty strings rather than Nothing, so their elements are still written
    ''' when no code sets them. XmlSerializer leaves out a string element whose value is Nothing.
    ''' </summary>
    Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
