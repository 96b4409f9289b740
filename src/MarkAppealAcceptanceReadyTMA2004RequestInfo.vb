Imports Microsoft.VisualBasic
Imports System
Imports torriZa.BO
Imports System.Xml.Serialization


''' <summary>
''' Carries the input for the mark-appeal-acceptance-ready TMA 2004 action as XML-serializable
''' properties, each mapped to an element with the same name. XmlSerializer builds the object
''' through the public parameterless constructor and then fills only the elements that are present.
''' Omitted values therefore stay at their defaults: 0 for the integers, False for bitLetter,
''' Nothing for strNotes and DateTime.MinValue for dtEventDateTime.
''' </summary>
<XmlRoot("MarkAppealAcceptanceReadyTMA2004RequestInfo")> _
Public Class MarkAppealAcceptanceReadyTMA2004RequestInfo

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

    Dim _intAttendantID As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    Dim _intReasonId As Integer
    <XmlElement("intReasonId")> _
    Public Property intReasonId() As Integer
        Get
            Return _intReasonId
        End Get
        Set(ByVal Value As Integer)
            _intReasonId = Value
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

    ''' <summary>
    ''' A missing date arrives as DateTime.MinValue, not as Nothing. A check for an empty value
    ''' cannot tell an omitted date from one that was supplied, so consumers have to compare against
    ''' MinValue.
    ''' </summary>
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

    Dim _intStageID As Integer
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    Dim _bitLetter As Boolean
    <XmlElement("bitLetter")> _
    Public Property bitLetter() As Boolean
        Get
            Return _bitLetter
        End Get
        Set(ByVal value As Boolean)
            _bitLetter = value
        End Set
    End Property

    Public Sub New()

    End Sub
End Class
