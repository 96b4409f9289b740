Imports System.Xml.Serialization
''' <summary>
''' The root spells "letter" in lower case, unlike the class name; since XML names are
''' case-sensitive, documents must use this exact form to deserialize.
''' </summary>
<XmlRoot("NoticeOfRejectionletterOutInformalRepresentationResponseInfo")>
Public Class NoticeOfRejectionLetterOutInformalRepresentationResponseInfo

    ''' <summary>
    ''' No constructor sets defaults. Unset fields stay Nothing and XmlSerializer omits their
    ''' elements.
    ''' </summary>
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
    ''' <summary>
    ''' ErrorCode and ErrorMessage are both Strings, so codes travel as text with no numeric parsing
    ''' or validation.
    ''' </summary>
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
