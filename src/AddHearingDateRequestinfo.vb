Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Xml.Serialization

''' <summary>
''' - REQUEST INFO USED FOR ADD HEARING DATE OPERATION.
''' </summary>
<XmlRoot("AddHearingDateRequestInfo")>
Public Class AddHearingDateRequestInfo
    ''' <summary>
    ''' The backing fields keep the values exactly as deserialized. No property in this class
    ''' validates, trims or converts anything.
    ''' </summary>
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As Integer
    Private _intnewStageID As Integer
    ''' <summary>
    ''' This is a plain Date, so a request without dtEventDateTime leaves it at Date.MinValue and
    ''' not Nothing.
    ''' </summary>
    Private _dtEventDateTime As Date
    Private _strNotes As String
    Private _intReasonID As Integer
    ''' <summary>
    ''' Unlike the event time, this field is nullable. A request that omits dtHearingDate leaves it
    ''' as Nothing, and callers must check HasValue before reading Value.
    ''' </summary>
    Private _dtHearingDate As Date?
    ''' <summary>
    ''' This defaults to False when the element is missing, so a missing flag cannot be told apart
    ''' from an explicit false.
    ''' </summary>
    Private _flgHearingDateValid As Boolean
    Private _nvCaseNumber As String

#Region "GETTERS AND SETTERS (MUTATORS AND ACCESSORS)"
    ''' <summary>
    ''' The XmlElement name fixes the wire name, so changing it changes the contract. Here it is
    ''' intAttendantId, which differs in case from UserProfileRequestInfo's intAttendantID, and XML
    ''' names are case-sensitive.
    ''' </summary>
    <XmlElement("intAttendantId")>
    Public Property intAttendantId As Integer
        Get
            Return (Me._intAttendantID)
        End Get
        Set(value As Integer)
            Me._intAttendantID = value
        End Set
    End Property

    ''' <summary>
    ''' Integer elements that are left out deserialize as 0. A ticket ID of 0 therefore means either
    ''' that none was sent or that 0 was sent.
    ''' </summary>
    <XmlElement("intTicketID")>
    Public Property intTicketID As Integer
        Get
            Return (Me._intTicketID)
        End Get
        Set(value As Integer)
            Me._intTicketID = value
        End Set
    End Property

    <XmlElement("intStageID")>
    Public Property intStageID As Integer
        Get
            Return (Me._intStageID)
        End Get
        Set(value As Integer)
            Me._intStageID = value
        End Set
    End Property

    ''' <summary>
    ''' The current stage and the new stage travel as two separate integers. This class does not
    ''' check that they differ or that either one is set.
    ''' </summary>
    <XmlElement("intnewStageID")>
    Public Property intnewStageID As Integer
        Get
            Return (Me._intnewStageID)
        End Get
        Set(value As Integer)
            Me._intnewStageID = value
        End Set
    End Property

    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime As Date
        Get
            Return (Me._dtEventDateTime)
        End Get
        Set(value As Date)
            Me._dtEventDateTime = value
        End Set
    End Property

    <XmlElement("strNotes")>
    Public Property strNotes As String
        Get
            Return (Me._strNotes)
        End Get
        Set(value As String)
            Me._strNotes = value
        End Set
    End Property

    <XmlElement("intReasonID")>
    Public Property intReasonID As Integer
        Get
            Return (Me._intReasonID)
        End Get
        Set(value As Integer)
            Me._intReasonID = value
        End Set
    End Property

    <XmlElement("dtHearingDate")>
    Public Property dtHearingDate As Date?
        Get
            Return (Me._dtHearingDate)
        End Get
        Set(value As Date?)
            Me._dtHearingDate = value
        End Set
    End Property

    <XmlElement("flgHearingDateValid")>
    Public Property flgHearingDateValid As Boolean
        Get
            Return (Me._flgHearingDateValid)
        End Get
        Set(value As Boolean)
            Me._flgHearingDateValid = value
        End Set
    End Property

    ''' <summary>
    ''' Like strNotes, this stays Nothing when the element is omitted, and it is never defaulted to
    ''' an empty string.
    ''' </summary>
    <XmlElement("nvCaseNumber")>
    Public Property nvCaseNumber As String
        Get
            Return (Me._nvCaseNumber)
        End Get
        Set(value As String)
            Me._nvCaseNumber = value
        End Set
    End Property
#End Region

End Class
