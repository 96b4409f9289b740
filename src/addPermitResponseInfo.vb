Imports System.Xml.Serialization

''' <summary>
''' Result returned by AddPermit.addPermit: an error code and message, plus intPermitId, which is 0
''' when never set.
''' </summary>
<XmlRoot("addPermitResponseInfo")> _
Public Class addPermitResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    Private _intPermitId As Integer
    <XmlElement("intPermitId")> _
    Public Property intPermitId() As Integer
        Get
            Return _intPermitId
        End Get
        Set(ByVal value As Integer)
            _intPermitId = value
        End Set
    End Property

    ''' <summary>
    ''' Starting both strings as empty makes XmlSerializer emit the ErrorCode and ErrorMessage
    ''' elements even when nothing fills them, since Nothing strings would be omitted.
    ''' </summary>
    Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
