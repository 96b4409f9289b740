' Holds the error code and message returned for the Return From Stat Dec Rejected action.
Imports System.Xml.Serialization

<XmlRoot("ReturnFromStatDecRejectedResponseInfo")> Public Class ReturnFromStatDecRejectedResponseInfo

    ''' <summary>
    ''' With no constructor, these start as Nothing, and an element whose value is Nothing is left
    ''' out of the serialized XML.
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
