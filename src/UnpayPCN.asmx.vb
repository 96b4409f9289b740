Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.EventManagement
Imports torriZa.Utility
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' XmlRoot and XmlElement fix the wire names, and fields without initializers leave omitted
''' elements at 0, Nothing or DateTime.MinValue.
''' </summary>
<XmlRoot("unPayPCNRequestInfo")> _
Public Class unPayPCNRequestInfo

    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _dtEventDateTime As DateTime
    Private _intStageId As Integer
    Private _ntxtEventNotes As String
    ''' <summary>
    ''' Carried alongside the String display forms below. Nothing in this class keeps a Decimal and
    ''' its display string consistent.
    ''' </summary>
    Private _monPaymentTotal As Decimal
    Private _monBalanceOutstanding As Decimal
    Private _monPaymentTotalDisplay As String
    Private _intReasonID As Integer
    Private _monAmountOwedDisplay As String
    Private _monAmountPaidToDateDisplay As String
    Private _nvLocaleID As String

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    ''' <summary>
    ''' The element name is intAttendantId while the property is intAttendantID. Because XML is
    ''' case-sensitive, a request using the property's spelling is ignored and the value stays 0.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    ''' <summary>
    ''' The element is intStageID, matching the property rather than the field's casing. Only the
    ''' attribute string matters on the wire.
    ''' </summary>
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property

    <XmlElement("ntxtEventNotes")> _
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal Value As String)
            _ntxtEventNotes = Value
        End Set
    End Property

    <XmlElement("monPaymentTotal")> _
    Public Property monPaymentTotal() As Decimal
        Get
            Return _monPaymentTotal
        End Get
        Set(ByVal Value As Decimal)
            _monPaymentTotal = Value
        End Set
    End Property

    <XmlElement("monBalanceOutstanding")> _
    Public Property monBalanceOutstanding() As Decimal
        Get
            Return _monBalanceOutstanding
        End Get
        Set(ByVal Value As Decimal)
            _monBalanceOutstanding = Value
        End Set
    End Property


    ''' <summary>
    ''' This and the other Display properties are plain strings. No formatting or parsing is done
    ''' here, so callers must supply text already formatted.
    ''' </summary>
    <XmlElement("monPaymentTotalDisplay")> _
    Public Property monPaymentTotalDisplay() As String
        Get
            Return _monPaymentTotalDisplay
        End Get
        Set(ByVal Value As String)
            _monPaymentTotalDisplay = Value
        End Set
    End Property

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <XmlElement("monAmountPaidToDateDisplay")> _
    Public Property monAmountPaidToDateDisplay() As String
        Get
            Return _monAmountPaidToDateDisplay
        End Get
        Set(ByVal Value As String)
            _monAmountPaidToDateDisplay = Value
        End Set
    End Property

    <XmlElement("monAmountOwedDisplay")> _
    Public Property monAmountOwedDisplay() As String
        Get
            Return _monAmountOwedDisplay
        End Get
        Set(ByVal Value As String)
            _monAmountOwedDisplay = Value
        End Set
    End Property

    ''' <summary>
    ''' No default here, unlike the "en" default in addPrePayRequestInfo, so an omitted element
    ''' leaves Nothing.
    ''' </summary>
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
End Class

''' <summary>
''' Both error fields start as Nothing and are omitted from the serialized XML until set.
''' </summary>
<XmlRoot("unPayPCNResponseInfo")> _
Public Class unPayPCNResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

End Class
