' XML-serializable result of adding a ticket, holding an error code, an error message and the new
' ticket's ID. A fresh instance has empty error strings and ID 0, which is what a caller sees for
' any field the service does not set.
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

<XmlRoot("addTicketResponseInfo")> _
Public Class addTicketResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String
    ''' <summary>
    ''' The backing field is a String while intTicketId is an Integer, so each get and set converts
    ''' between them; setting 42 stores "42" and reading it returns 42.
    ''' </summary>
    Private _intTicketId As String
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
        ' Assigning 0 to the String field stores "0", so a new response reports ticket ID 0.
        _intTicketId = 0
    End Sub
    ''' <summary>
    ''' Get or Set ErrorCode.
    ''' </summary>
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set ErrorMessage.
    ''' </summary>
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property


    <XmlElement("intTicketId")> _
    Public Property intTicketId() As Integer
        Get
            Return _intTicketId
        End Get
        Set(ByVal value As Integer)
            _intTicketId = value
        End Set
    End Property

End Class
