Imports Microsoft.VisualBasic

''' <summary>
''' XML contract for the MarkStatDecRejected request. It has a subset of the finish-state members,
''' without assignee, next-stage, current-date or locale elements. Element names come from the
''' XmlElement attributes.
''' </summary>
<System.Xml.Serialization.XmlRoot("MarkStatDecRejectedRequestInfo")> _
Public Class MarkStatDecRejectedRequestInfo

#Region "Attributes"

    'these attributes are used to store request
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' Text field behind an Integer property, so values are converted on each get and set. For
    ''' example, 12 is stored as "12", and an unset field reads back as 0.
    ''' </summary>
    Private _intStageID As String
    ''' <summary>
    ''' Stays at Date.MinValue if the request omits dtEventDateTime.
    ''' </summary>
    Private _dtEventDateTime As Date
    Private _strNotes As String
    ''' <summary>
    ''' An absent intReasonID element leaves this at 0.
    ''' </summary>
    Private _intReasonID As Integer

#End Region

#Region "Getters and Setters"

    ''' <summary>
    ''' The element name is intAttendantId, which differs in case from the field; XML matching is
    ''' case-sensitive.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intAttendantId")> _
  Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

#End Region
End Class

''' <summary>
''' Response contract with two string members. They stay Nothing, and so are left out of the XML,
''' unless set.
''' </summary>
<System.Xml.Serialization.XmlRoot("MarkStatDecRejectedResponseInfo")> _
Public Class MarkStatDecRejectedResponseInfo

#Region "Attributes"
    Private _ErrorCode As String
    Private _ErrorMessage As String
#End Region

#Region "Getter/Setters"
    <System.Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property
#End Region
End Class
