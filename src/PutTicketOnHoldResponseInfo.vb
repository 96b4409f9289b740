' Holds the error code and message returned for the put-on-hold action.
Imports System.Xml.Serialization

<XmlRoot("PutTicketOnHoldResponseInfo")> Public Class PutTicketOnHoldResponseInfo

    ''' <summary>
    ''' No constructor sets these, so they start as Nothing, and the serializer omits an element
    ''' whose value is still Nothing.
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
