Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' Request for marking a ticket in appeal. Element names are case-sensitive, so callers must send
''' exactly the names given in the XmlElement attributes.
''' </summary>
<XmlRoot("MarkInAppealRequestInfo")> _
Public Class MarkInAppealRequestInfo
    ''' <summary>
    ''' The element is "intAttendantId" with a lowercase d, while the fixed adjust charge request
    ''' uses "intAttendantID".
    ''' </summary>
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    ''' <summary>
    ''' An omitted intReasonID stays 0, and an omitted dtEventDateTime stays DateTime.MinValue.
    ''' </summary>
    Private _intReasonID As Integer

    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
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

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' An omitted strNotes element stays Nothing rather than an empty string.
    ''' </summary>
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
End Class
