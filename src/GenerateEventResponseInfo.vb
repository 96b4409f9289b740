' Returns the outcome of the GenerateEvent web method, whose catch block puts Err.Number,
' converted to a string, into ErrorCode and the exception text into ErrorMessage.
Imports System.Xml

Imports System.Xml.Serialization

<XmlRoot("GenerateEventResponseInfo")> _
Public Class GenerateEventResponseInfo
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

    ''' <summary>
    ''' Empty strings rather than Nothing, so XmlSerializer still writes both elements on success
    ''' instead of leaving them out.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
