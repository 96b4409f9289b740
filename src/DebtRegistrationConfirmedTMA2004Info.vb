' Defines the XML shapes of the request and response for the Debt Registration Confirmed TMA 2004
' web method. XmlSerializer fills the request by the element names on each property and writes the
' response as an ErrorCode and ErrorMessage pair. Any element left out keeps its type default: 0,
' False, Nothing or DateTime.MinValue. The web service hands the request to BO_TicketTMA2004 and
' copies that object's response fields across. If xmlParams is non-empty, the service then runs it
' through BO_ConfigurableBulk.parseXMLAndUpdateFields.
Imports System.Web.Services
Imports System.Xml.Serialization

''' <summary>
''' Class to hold information to perform the Debt Registration Confirmed TMA 2004 action
''' </summary>
<XmlRoot("DebtRegistrationConfirmedTMA2004RequestInfo")>
Public Class DebtRegistrationConfirmedTMA2004RequestInfo

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As Date
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _xmlParams As String
    Private _nvDesc As String
    Private _nvStatus As String
    Private _intEventType As Integer
    Private _intEventDesc As Integer
    Private _bitPayment As Boolean
    Private _isBulkAction As Boolean
    <XmlElement("isBulkAction")>
    Public Property isBulkAction() As Boolean
        Get
            Return _isBulkAction
        End Get
        Set(ByVal value As Boolean)
            _isBulkAction = value
        End Set
    End Property
    <XmlElement("bitPayment")>
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property
    <XmlElement("intEventDesc")>
    Public Property intEventDesc() As Integer
        Get
            Return _intEventDesc
        End Get
        Set(ByVal value As Integer)
            _intEventDesc = value
        End Set
    End Property

    <XmlElement("intEventType")>
    Public Property intEventType() As Integer
        Get
            Return _intEventType
        End Get
        Set(ByVal value As Integer)
            _intEventType = value
        End Set
    End Property

    <XmlElement("nvStatus")>
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property

    <XmlElement("nvDesc")>
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
        End Set
    End Property

    ''' <summary>
    ''' This runs only after the main action has returned without throwing. If the parse result is
    ''' not empty and does not start with "&lt;br/&gt;", it is appended to the response
    ''' ErrorMessage, while ErrorCode keeps the main action's code.
    ''' </summary>
    <XmlElement("xmlParams")>
    Public Property xmlParams() As String
        Get
            Return _xmlParams
        End Get
        Set(ByVal value As String)
            _xmlParams = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer matches element names case-sensitively, so a client must send exactly
    ''' intAttendantId; for example, intAttendantID would be ignored and leave 0.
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

    ''' <summary>
    ''' An omitted Integer element reads as 0, so the service cannot tell a missing ticket id from a
    ''' sent 0.
    ''' </summary>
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

    ''' <summary>
    ''' A missing element leaves DateTime.MinValue. Text that is not in xs:dateTime form makes
    ''' deserialization of the whole request fail before the web method body runs.
    ''' </summary>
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
End Class

''' <summary>
''' Holds information regarding the Debt Registration Confirmed TMA 2004 action
''' </summary>
<XmlRoot("DebtRegistrationConfirmedTMA2004ResponseInfo")>
Public Class DebtRegistrationConfirmedTMA2004ResponseInfo
    ''' <summary>
    ''' The service fills this with the business layer's code or, when an exception escapes, with
    ''' Err.Number converted to text.
    ''' </summary>
    Private _ErrorCode As String
    ''' <summary>
    ''' This can hold the main action's message with a field-update error appended after
    ''' ",&lt;br/&gt;", as the service builds it.
    ''' </summary>
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
