Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' Request message for the fixed adjust charge operation. XmlRoot and XmlElement set the element
''' names on the wire, and XML names are case-sensitive, so a property can be renamed safely but
''' changing an attribute name breaks existing callers.
''' </summary>
<XmlRoot("AddFixedAdjustChargeTicketRequestInfo")> _
Public Class AddFixedAdjustChargeTicketRequestInfo

    ''' <summary>
    ''' These element names use the "ID" spelling (intTicketID, intAttendantID, intStageID). Some
    ''' other request classes expect "intAttendantId", so each message must be matched separately.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intStageID As Integer
    ''' <summary>
    ''' The serializer only sets elements it finds. An omitted DateTime stays DateTime.MinValue, and
    ''' omitted Integer, Decimal and Double elements stay zero.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    ''' <summary>
    ''' Decimal holds the balance exactly, without the binary rounding that the Double used for the
    ''' percentage can introduce.
    ''' </summary>
    Private _monNewBalance As Decimal
    Private _nvStatus As String
    Private _intEventType As Integer
    Private _intEventDesc As Integer
    ''' <summary>
    ''' No range check is applied, so zero, negative or very large percentages are passed on
    ''' unchanged.
    ''' </summary>
    Private _floatAdjustPercent As Double
    ''' <summary>
    ''' String elements missing from the XML stay Nothing, not empty.
    ''' </summary>
    Private _nvLocaleId As String
    Private _nvDesc As String

    ''' <summary>
    ''' Every property here is a plain pass-through to its field, with no validation or conversion.
    ''' </summary>
    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    <XmlElement("nvLocaleId")> _
    Public Property nvLocaleId() As String
        Get
            Return _nvLocaleId
        End Get
        Set(ByVal Value As String)
            _nvLocaleId = Value
        End Set
    End Property

    <XmlElement("floatAdjustPercent")> _
    Public Property floatAdjustPercent() As Double
        Get
            Return _floatAdjustPercent
        End Get
        Set(ByVal Value As Double)
            _floatAdjustPercent = Value
        End Set
    End Property

    <XmlElement("intEventDesc")> _
    Public Property intEventDesc() As Integer
        Get
            Return _intEventDesc
        End Get
        Set(ByVal value As Integer)
            _intEventDesc = value
        End Set
    End Property

    <XmlElement("intEventType")> _
    Public Property intEventType() As Integer
        Get
            Return _intEventType
        End Get
        Set(ByVal Value As Integer)
            _intEventType = Value
        End Set
    End Property

    <XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("monNewBalance")> _
    Public Property monNewBalance() As Decimal
        Get
            Return _monNewBalance
        End Get
        Set(ByVal value As Decimal)
            _monNewBalance = value
        End Set
    End Property

End Class
