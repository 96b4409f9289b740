Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' Request for confirming a warrant request. Each property is a plain pass-through, and XmlElement
''' names fix the case-sensitive element names callers must send.
''' </summary>
<XmlRoot("WarrantRequestConfirmedRequestInfo")> _
Public Class WarrantRequestConfirmedRequestInfo

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    ''' <summary>
    ''' Extra field values as XML text. The service parses them only when the value is neither
    ''' Nothing nor empty, and only after the ticket operation has returned.
    ''' </summary>
    Private _xmlParams As String
    Private _nvDesc As String
    ''' <summary>
    ''' Omitted string elements such as nvStatus, nvDesc and strNotes stay Nothing.
    ''' </summary>
    Private _nvStatus As String
    ''' <summary>
    ''' Omitted Integer elements stay 0.
    ''' </summary>
    Private _intEventType As Integer
    Private _intEventDesc As Integer
    ''' <summary>
    ''' Omitted Boolean elements stay False, so a caller that sends no isBulkAction or bitPayment
    ''' element is treated the same as one that sends false.
    ''' </summary>
    Private _bitPayment As Boolean
    Private _isBulkAction As Boolean

    <XmlElement("isBulkAction")> _
     Public Property isBulkAction() As Boolean
        Get
            Return _isBulkAction
        End Get
        Set(ByVal value As Boolean)
            _isBulkAction = value
        End Set
    End Property

    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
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

    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    ''' <summary>
    ''' Carries XML as a string value. A client must escape it as text in the SOAP body instead of
    ''' embedding raw markup.
    ''' </summary>
    <XmlElement("xmlParams")> _
    Public Property xmlParams() As String
        Get
            Return _xmlParams
        End Get
        Set(ByVal value As String)
            _xmlParams = value
        End Set
    End Property

    ''' <summary>
    ''' The element is "intAttendantId" with a lowercase d, unlike "intTicketID" and "intStageID",
    ''' so callers must use both spellings exactly.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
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

    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    ''' <summary>
    ''' An omitted dtEventDateTime stays DateTime.MinValue.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

End Class
