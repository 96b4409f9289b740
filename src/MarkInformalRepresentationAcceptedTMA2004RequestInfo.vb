Imports system.xml.serialization


''' <summary>
''' XmlSerializer fills this class through the implicit parameterless constructor. Absent Integer
''' elements leave 0, and an absent dtEventDateTime leaves DateTime.MinValue.
''' </summary>
<XmlRoot("MarkInformalRepresentationAcceptedTMA2004RequestInfo")> _
Public Class MarkInformalRepresentationAcceptedTMA2004RequestInfo
    Private _intAttendantID As Integer
    ''' <summary>
    ''' The element name is intAttendantId, with a lowercase d, unlike intTicketID and intStageID.
    ''' XML names are case-sensitive, so clients must send this exact spelling.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    Private _intTicketID As Integer
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketId
        End Get
        Set(ByVal Value As Integer)
            _intTicketId = Value
        End Set
    End Property

    Private _intStageID As String
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Read from XML Schema dateTime text. It stays DateTime.MinValue when the element is missing.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Free text notes. They are Nothing when omitted and are not trimmed or checked here.
    ''' </summary>
    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    ''' <summary>
    ''' Reason id, 0 when the element is absent.
    ''' </summary>
    Private _intReasonID As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
End Class
