' Returns the result of a fine import to the caller. It carries the fine id chosen by the business
' object together with an error code and message.
Imports System.Xml.Serialization
<XmlRoot("ImportFineResponseInfo")>
Public Class ImportFineResponseInfo
    ''' <summary>
    ''' Starts both error strings as empty and not Nothing, so a response that no one updates still
    ''' serializes empty ErrorCode and ErrorMessage elements.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
    ''' <summary>
    ''' Defaults to 0 until the business object fills it in.
    ''' </summary>
    Private _intFineId As Integer
    <XmlElement("intFineId")>
    Public Property intFineId() As Integer
        Get
            Return _intFineId
        End Get
        Set(value As Integer)
            _intFineId = value
        End Set
    End Property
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
