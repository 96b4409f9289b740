Imports system.xml.serialization


''' <summary>
''' Request body for undoing a pre-paid card payment, filled by XmlSerializer through the implicit
''' parameterless constructor. Every numeric member falls back to 0, and dtEventDateTime to
''' DateTime.MinValue, when its element is absent.
''' </summary>
<XmlRoot("UndoPrePaidCardRequestInfo")> _
Public Class UndoPrePaidCardRequestInfo

    ''' <summary>
    ''' The inteCardID element and property are stored in the field _intObjectID. Renaming the field
    ''' does not affect the XML, but renaming the element does.
    ''' </summary>
    Private _intObjectID As Integer
    <XmlElement("inteCardID")> _
    Public Property inteCardID() As Integer
        Get
            Return _intObjectID
        End Get
        Set(ByVal Value As Integer)
            _intObjectID = Value
        End Set
    End Property

    ''' <summary>
    ''' Payment id, 0 if not supplied, so a missing element cannot be told apart from an explicit 0.
    ''' </summary>
    Private _intPaymentID As Integer
    <XmlElement("intPaymentID")> _
    Public Property intPaymentID() As Integer
        Get
            Return _intPaymentID
        End Get
        Set(ByVal Value As Integer)
            _intPaymentID = Value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    Private _strNotes As String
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
    ''' Date is the Visual Basic name for DateTime, so this is read from XML Schema dateTime text
    ''' just like in the other request classes.
    ''' </summary>
    Private _dtEventDateTime As Date
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    Private _intStageID As Integer
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    Private _intReasonID As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    ''' <summary>
    ''' Status and description column are free text. Nothing in this class checks them against a set
    ''' of values.
    ''' </summary>
    Private _strStatus As String
    <XmlElement("strStatus")> _
    Public Property strStatus() As String
        Get
            Return _strStatus
        End Get
        Set(ByVal Value As String)
            _strStatus = Value
        End Set
    End Property

    Private _strDescCol As String
    <XmlElement("strDescCol")> _
    Public Property strDescCol() As String
        Get
            Return _strDescCol
        End Get
        Set(ByVal Value As String)
            _strDescCol = Value
        End Set
    End Property

    ''' <summary>
    ''' The event description id and event type id are independent Integers. No relationship between
    ''' them is enforced here.
    ''' </summary>
    Private _intEventDescID As Integer
    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property

    Private _intEventTypeID As Integer
    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Operation id, 0 when the element is omitted.
    ''' </summary>
    Private _intOperationID As Integer
    <XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal Value As Integer)
            _intOperationID = Value
        End Set
    End Property

    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
    ''' <summary>
    ''' Decimal keeps the balance exact, so a value such as 10.10 is not rounded the way a Double
    ''' could round it. XmlSerializer reads the element culture-invariantly, so the separator must
    ''' be a period.
    ''' </summary>
    Private _balanceOutstanding As Decimal
    <XmlElement("balanceOutstanding")> _
    Public Property balanceOutstanding() As Decimal
        Get
            Return _balanceOutstanding
        End Get
        Set(ByVal Value As Decimal)
            _balanceOutstanding = Value
        End Set
    End Property
    ''' <summary>
    ''' A separate decimal from balanceOutstanding. Nothing here checks that the two agree, or that
    ''' either one is non-negative.
    ''' </summary>
    Private _PaymentBalance As Decimal
    <XmlElement("PaymentBalance")> _
    Public Property PaymentBalance() As Decimal
        Get
            Return _PaymentBalance
        End Get
        Set(ByVal Value As Decimal)
            _PaymentBalance = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer flag-like value, 0 when absent. Its allowed values are not restricted in this class.
    ''' </summary>
    Private _intExitFromReapp As Integer
    <XmlElement("intExitFromReapp")> _
    Public Property intExitFromReapp() As Integer
        Get
            Return _intExitFromReapp
        End Get
        Set(ByVal Value As Integer)
            _intExitFromReapp = Value
        End Set
    End Property


End Class
