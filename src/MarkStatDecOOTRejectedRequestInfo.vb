Imports System.Xml.Serialization

''' <summary>
''' No constructor is declared, so XmlSerializer uses the compiler's public parameterless one;
''' omitted elements keep their type defaults.
''' </summary>
<XmlRoot("MarkStatDecOOTRejectedRequestInfo")>
Public Class MarkStatDecOOTRejectedRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' Stored as text though the property is Integer: setting 7 stores "7" and reading converts it
    ''' back to 7, while an unset field reads as 0.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer

    ''' <summary>
    ''' The element name ends in a lowercase d, and XML names are case-sensitive, so a request
    ''' sending intAttendantID leaves this property at 0.
    ''' </summary>
    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal x As Integer)
            _intAttendantID = x
        End Set
    End Property

    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal x As Integer)
            _intTicketID = x
        End Set
    End Property

    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal x As Integer)
            _intStageID = x
        End Set
    End Property

    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal x As DateTime)
            _dtEventDateTime = x
        End Set
    End Property

    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal x As String)
            _strNotes = x
        End Set
    End Property

    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal x As Integer)
            _intReasonID = x
        End Set
    End Property

End Class
