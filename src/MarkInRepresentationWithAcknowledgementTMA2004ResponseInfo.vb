Imports System.Xml.Serialization

''' <summary>
''' Carries only the outcome of the call: a code and a message, both as strings.
''' </summary>
<XmlRoot("MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo")>
Public Class MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo

    ''' <summary>
    ''' Text code. The web method stores numeric Err.Number values here through implicit conversion,
    ''' so an error number 5 arrives as "5".
    ''' </summary>
    Dim _ErrorCode As String
    Dim _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
