Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' Both fields start as Nothing and are left out of the XML until set. The service may append
''' field-update error text to ErrorMessage after copying it from the ticket.
''' </summary>
<XmlRoot("WarrantRequestConfirmedResponseInfo")> _
Public Class WarrantRequestConfirmedResponseInfo

    Private _ErrorCode As String

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    Private _ErrorMessage As String

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

End Class
