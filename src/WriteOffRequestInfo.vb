' Defines the XML-serializable input for a ticket write-off: attendant, ticket, stage, event time,
' notes, reason, the assigned user, the amounts owed and paid, and a locale. Properties only store
' and return their fields, with no validation. Missing elements leave 0, DateTime.MinValue or
' Nothing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Services.Description

<XmlRoot("WriteOffRequestInfo")> _
Public Class WriteOffRequestInfo

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As Integer
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    ''' <summary>
    ''' intUserAssignedTo is a plain integer, and an absent element yields 0.
    ''' </summary>
    Private _intUserAssignedTo As Integer
    ''' <summary>
    ''' Both money values are kept as strings, so no numeric parsing or range check happens here. A
    ''' caller may send "12.50" or an empty value, and the BO receives the text as given.
    ''' </summary>
    Private _monAmountOwned As String
    Private _monAmountPaid As String
    Private _nvLocaleID As String

    ''' <summary>
    ''' The element is intAttendantId with a lower-case d, while the backing field uses ID. XML
    ''' matching is case-sensitive, so only intAttendantId fills this value.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set(ByVal Value As Integer)
            Me._intAttendantID = Value
        End Set
    End Property
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set(ByVal Value As Integer)
            Me._intTicketID = Value
        End Set
    End Property
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set(ByVal Value As Integer)
            Me._intStageID = Value
        End Set
    End Property
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return Me._dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            Me._dtEventDateTime = Value
        End Set
    End Property
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set(ByVal Value As String)
            Me._strNotes = Value
        End Set
    End Property
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set(ByVal Value As Integer)
            Me._intReasonID = Value
        End Set
    End Property
    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
        Get
            Return Me._intUserAssignedTo
        End Get
        Set(ByVal Value As Integer)
            Me._intUserAssignedTo = Value
        End Set
    End Property
    <XmlElement("monAmountOwned")> _
    Public Property monAmountOwned() As String
        Get
            Return Me._monAmountOwned
        End Get
        Set(ByVal Value As String)
            Me._monAmountOwned = Value
        End Set
    End Property
    <XmlElement("monAmountPaid")> _
    Public Property monAmountPaid() As String
        Get
            Return Me._monAmountPaid
        End Get
        Set(ByVal Value As String)
            Me._monAmountPaid = Value
        End Set
    End Property
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set(ByVal Value As String)
            Me._nvLocaleID = Value
        End Set
    End Property

End Class
