' Holds the error code and message returned for the Word Letter Out action.
Imports System.Xml.Serialization

<XmlRoot("WordLetterOutResponseInfo")> Public Class WordLetterOutResponseInfo

    ''' <summary>
    ''' No constructor sets these, so they start as Nothing, and an unset element is omitted when
    ''' serialized.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
