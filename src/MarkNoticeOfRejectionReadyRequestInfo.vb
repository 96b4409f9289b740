Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Request for the mark notice of rejection ready operation. Every property is a plain pass-through
''' with no validation.
''' </summary>
<XmlRoot("MarkNoticeOfRejectionReadyRequestInfo")> _
Public Class MarkNoticeOfRejectionReadyRequestInfo

    ''' <summary>
    ''' Element names here use "ID" for the ticket, attendant and stage, but "Id" in intReasonId.
    ''' XML matching is case-sensitive, so each name must be sent exactly as written.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    ''' <summary>
    ''' Omitted Integer elements stay 0.
    ''' </summary>
    Private _intReasonId As Integer
    ''' <summary>
    ''' An omitted strNotes element stays Nothing.
    ''' </summary>
    Private _strNotes As String
    ''' <summary>
    ''' An omitted date stays DateTime.MinValue, because the serializer only sets elements it finds.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    Private _intStageID As Integer

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <XmlElement("intReasonId")> _
    Public Property intReasonId() As Integer
        Get
            Return _intReasonId
        End Get
        Set(ByVal value As Integer)
            _intReasonId = value
        End Set
    End Property

    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

End Class
