Imports System.Xml.Serialization
''' <summary>
''' XmlSerializer maps this class to a root element with exactly this name. Because no constructor
''' is declared, the implicit public parameterless one lets the serializer create instances, and
''' elements that match no property are skipped by default.
''' </summary>
<XmlRoot("MarkNoticeOfAcceptanceReadyRequestInfo")>
Public Class MarkNoticeOfAcceptanceReadyRequestInfo

    Private _intTicketID As Integer
    ''' <summary>
    ''' The ticket and attendant IDs are plain Integers, so after deserializing, a missing element
    ''' cannot be told apart from an explicit 0.
    ''' </summary>
    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(value As Integer)
            _intTicketID = value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(value As Integer)
            _intAttendantID = value
        End Set
    End Property

    ''' <summary>
    ''' XML names are case-sensitive: this element is intReasonId, while the rejection request uses
    ''' intReasonID.
    ''' </summary>
    Private _intReasonId As Integer
    <XmlElement("intReasonId")>
    Public Property intReasonId() As Integer
        Get
            Return _intReasonId
        End Get
        Set(value As Integer)
            _intReasonId = value
        End Set
    End Property

    Private _strNotes As String
    ''' <summary>
    ''' A missing strNotes element leaves Nothing, while an empty element gives an empty string;
    ''' nothing here trims the text or checks its length.
    ''' </summary>
    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(value As String)
            _strNotes = value
        End Set
    End Property

    ''' <summary>
    ''' A plain Date: an absent element leaves midnight on 1 January of year 1, and absent integers
    ''' leave 0.
    ''' </summary>
    Private _dtEventDateTime As Date
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    Private _intStageID As Integer
    ''' <summary>
    ''' No setter in this class checks ranges, so every Int32 value passes through serialization
    ''' unchanged.
    ''' </summary>
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(value As Integer)
            _intStageID = value
        End Set
    End Property

End Class
