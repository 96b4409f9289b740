Imports Microsoft.VisualBasic
Imports System
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Holds the input for the Stat Dec rejection action as XML-serializable properties, and elements
''' missing from the request leave their properties at default values. The XML element names follow
''' the property names, including the lowercase d in intAttendantId.
''' </summary>
<XmlRoot("MarkStatDecRejectedTMA2004RequestInfo")> _
Public Class MarkStatDecRejectedTMA2004RequestInfo

    Dim _intAttendantID As Integer
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    Dim _intTicketID As Integer
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    ''' <summary>
    ''' The stage id is kept in a String field behind an Integer property. Each set stores the
    ''' number's text, so 7 becomes "7", and each get parses it back to an Integer through Visual
    ''' Basic's implicit conversion.
    ''' </summary>
    Dim _intStageID As String
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property
    Dim _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set

    End Property

    Dim _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    Dim _intReasonID As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    Public Sub New()

    End Sub
End Class
