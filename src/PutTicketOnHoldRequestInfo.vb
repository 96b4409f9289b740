' Defines the XML shape of the put-on-hold request, binding each property to an element under the
' root PutTicketOnHoldRequestInfo.
Imports System.Xml.Serialization
Imports System.Web.Services

<XmlRoot("PutTicketOnHoldRequestInfo")> Public Class PutTicketOnHoldRequestInfo


    ''' <summary>
    ''' Unset Integer fields read as 0 and unset String fields as Nothing, since the serializer
    ''' leaves a field alone when its element is absent.
    ''' </summary>
    Private _intAttendantID As Integer
    Private _intTicketID As Integer

    Private _intUserAssignedTo As Integer
    ''' <summary>
    ''' The stage field is a String while its property is an Integer, so values pass through
    ''' implicit conversion: setting 12 stores "12", and reading it back yields 12.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As Date
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _nvLocaleID As String


    ''' <summary>
    ''' The element is spelled intAttendantId, unlike intAttendantID in the Mark notice request; XML
    ''' element names are case-sensitive.
    ''' </summary>
    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
        Get
            intAttendantId = _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    <XmlElement("intUserAssignedTo")> Public Property intUserAssignedTo() As Integer
        Get
            intUserAssignedTo = _intUserAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intUserAssignedTo = value
        End Set
    End Property
    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property
    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("strNotes")> Public Property strNotes() As String
        Get
            strNotes = _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
    <XmlElement("intReasonID")> Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
    ''' <summary>
    ''' A text value that travels to the business object with the rest of the request.
    ''' </summary>
    <XmlElement("nvLocaleID")> Public Property nvLocaleID() As String
        Get
            nvLocaleID = _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property
End Class
