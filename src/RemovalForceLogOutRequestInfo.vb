' Defines the XML-serializable input for the force-logout action: attendant, ticket, stage, event
' time, notes, reason, status and description text, event type and description identifiers, an
' operation identifier and name, a locale and an enforcement vehicle. The properties simply store
' and return their fields, and each XmlElement attribute fixes the exact, case-sensitive element
' name. Missing elements leave 0, DateTime.MinValue or Nothing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Services.Description

<XmlRoot("RemovalForceLogOutRequestInfo")> _
Public Class RemovalForceLogOutRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' The stage is kept in a String although its property is an Integer, and Visual Basic converts
    ''' on each access. Setting 4 stores "4", and reading parses it back to 4.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    ''' <summary>
    ''' nvStatus, nvDesc, nvLocaleID and nvOperation are free strings, and no fixed set of values is
    ''' checked here.
    ''' </summary>
    Private _nvStatus As String
    Private _nvDesc As String
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    ''' <summary>
    ''' The numeric intOperationId and the text nvOperation are passed through independently, so
    ''' nothing here keeps them consistent.
    ''' </summary>
    Private _intOperationId As Integer
    Private _nvLocaleID As String
    Private _nvOperation As String
    Private _intEnforceVehicleID As Integer

    ''' <summary>
    ''' An absent intEnforceVehicleID element leaves 0.
    ''' </summary>
    <XmlElement("intEnforceVehicleID")>
    Public Property intEnforceVehicleID() As Integer
        Get
            Return Me._intEnforceVehicleID
        End Get
        Set(value As Integer)
            Me._intEnforceVehicleID = value
        End Set
    End Property

    ''' <summary>
    ''' The element is named intAttendantId with a lower-case d. XML names are case-sensitive, so a
    ''' request that sends intAttendantID leaves this at 0.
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

    <XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return Me._nvStatus
        End Get
        Set(ByVal Value As String)
            Me._nvStatus = Value
        End Set
    End Property

    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return Me._nvDesc
        End Get
        Set(ByVal Value As String)
            Me._nvDesc = Value
        End Set
    End Property
    ''' <summary>
    ''' The event type and event description identifiers are separate integers, and neither is
    ''' derived from the other.
    ''' </summary>
    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return Me._intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            Me._intEventTypeID = Value
        End Set
    End Property
    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return Me._intEventDescID
        End Get
        Set(ByVal Value As Integer)
            Me._intEventDescID = Value
        End Set
    End Property
    <XmlElement("intOperationId")> _
    Public Property intOperationId() As Integer
        Get
            Return Me._intOperationId
        End Get
        Set(ByVal Value As Integer)
            Me._intOperationId = Value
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

    <XmlElement("nvOperation")> _
    Public Property nvOperation() As String
        Get
            Return Me._nvOperation
        End Get
        Set(ByVal Value As String)
            Me._nvOperation = Value
        End Set
    End Property
End Class
