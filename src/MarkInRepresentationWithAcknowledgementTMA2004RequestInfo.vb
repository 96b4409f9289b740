Imports System.Xml.Serialization

''' <summary>
''' XmlSerializer uses this root name when the object is the document root. Here it matches the
''' class name exactly.
''' </summary>
<XmlRoot("MarkInRepresentationWithAcknowledgementTMA2004RequestInfo")>
Public Class MarkInRepresentationWithAcknowledgementTMA2004RequestInfo

    'extra attributes for representation instruction Ready
    Dim _intAttendantID As Integer
    Dim _intTicketID As Integer
    Dim _intStageID As String
    ''' <summary>
    ''' If an element is missing from the incoming XML, its field keeps the default: 0 for integers,
    ''' Nothing for strNotes, and Date.MinValue for this date.
    ''' </summary>
    Dim _dtEventDateTime As Date
    Dim _strNotes As String
    Dim _intReasonID As Integer
    ''' <summary>
    ''' Carries an assigned-to id alongside the attendant id, so two user ids travel in the same
    ''' request.
    ''' </summary>
    Dim _intAssignedTo As Integer

    ''' <summary>
    ''' The XmlElement strings fix the case-sensitive wire names. Editing one breaks callers, while
    ''' renaming the property does not.
    ''' </summary>
    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    <XmlElement("intAssignedTo")>
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intAssignedTo = value
        End Set
    End Property

End Class
