Imports System.Xml.Serialization

''' <summary>
''' XmlSerializer matches each element to the property of the same name; any element not sent leaves
''' its property at the type default, so integers read 0, Booleans False, strings Nothing and the
''' date DateTime.MinValue.
''' </summary>
<XmlRoot("RecordPhoneCallVisitRequestInfo")> _
Public Class RecordPhoneCallVisitRequestInfo
    ''' <summary>
    ''' Each private field backs exactly one property below with no validation or conversion, so a
    ''' read always returns the value last written by the deserializer or by code.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intStageID As Integer
    Private _dtEventDateTime As DateTime
    Private _intReasonID As Integer
    Private _strNotes As String
    Private _strCallerVisitorName As String
    Private _strPhoneCallorVisit As String
    Private _strAddress As String
    ''' <summary>
    ''' Seven independent Boolean flags; nothing here makes them exclusive, so bitbehaviorNormal and
    ''' bitbehaviorViolent may both be True in one request, and any flag not sent stays False.
    ''' </summary>
    Private _bitbehaviorNormal As Boolean
    Private _bitbehaviorAgitated As Boolean
    Private _bitbehaviorDisrespectful As Boolean
    Private _bitbehaviorRacist As Boolean
    Private _bitbehaviorAbusive As Boolean
    Private _bitbehaviorThreatening As Boolean
    Private _bitbehaviorViolent As Boolean
    ''' <summary>
    ''' An ID of 0 is what a request without this element produces, so 0 cannot be told apart from
    ''' an omitted value.
    ''' </summary>
    Private _intUserAssignedTo As Integer
    Private _intOperationID As Integer
    ''' <summary>
    ''' These four values travel in the request like every other field; this class puts no rule on
    ''' their contents or on how they relate.
    ''' </summary>
    Private _pstrStatus As String
    Private _pstrDescCol As String
    Private _pintEventDescID As Integer
    Private _pintEventTypeID As Integer
    ''' <summary>
    ''' The numeric source type and its text description are sent separately; nothing here keeps the
    ''' two consistent with each other.
    ''' </summary>
    Private _intSourceType As Integer
    Private _bitPayment As Boolean
    Private _nvSourceTypeDesc As String
    Private _nvLocaleID As String

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal x As Integer)
            _intTicketID = x
        End Set
    End Property
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal x As Integer)
            _intAttendantID = x
        End Set
    End Property
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal x As Integer)
            _intStageID = x
        End Set
    End Property
    ''' <summary>
    ''' Read from xs:dateTime text; omitting the element leaves DateTime.MinValue, not the current
    ''' time.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal x As DateTime)
            _dtEventDateTime = x
        End Set
    End Property
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal x As Integer)
            _intReasonID = x
        End Set
    End Property
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal x As String)
            _strNotes = x
        End Set
    End Property
    <XmlElement("strCallerVisitorName")> _
    Public Property strCallerVisitorName() As String
        Get
            Return _strCallerVisitorName
        End Get
        Set(ByVal x As String)
            _strCallerVisitorName = x
        End Set
    End Property
    ''' <summary>
    ''' A free string with no check against a fixed set of values, so any text, including an empty
    ''' string, passes through unchanged.
    ''' </summary>
    <XmlElement("strPhoneCallorVisit")> _
    Public Property strPhoneCallorVisit() As String
        Get
            Return _strPhoneCallorVisit
        End Get
        Set(ByVal x As String)
            _strPhoneCallorVisit = x
        End Set
    End Property
    <XmlElement("strAddress")> _
    Public Property strAddress() As String
        Get
            Return _strAddress
        End Get
        Set(ByVal x As String)
            _strAddress = x
        End Set
    End Property
    ''' <summary>
    ''' Each behavior element accepts xs:boolean text, true, false, 1 or 0; other text such as yes
    ''' makes the whole request fail to deserialize.
    ''' </summary>
    <XmlElement("bitbehaviorNormal")> _
    Public Property bitbehaviorNormal() As Boolean
        Get
            Return _bitbehaviorNormal
        End Get
        Set(ByVal x As Boolean)
            _bitbehaviorNormal = x
        End Set
    End Property
    <XmlElement("bitbehaviorAgitated")> _
    Public Property bitbehaviorAgitated() As Boolean
        Get
            Return _bitbehaviorAgitated
        End Get
        Set(ByVal x As Boolean)
            _bitbehaviorAgitated = x
        End Set
    End Property
    <XmlElement("bitbehaviorDisrespectful")> _
    Public Property bitbehaviorDisrespectful() As Boolean
        Get
            Return _bitbehaviorDisrespectful
        End Get
        Set(ByVal x As Boolean)
            _bitbehaviorDisrespectful = x
        End Set
    End Property
    <XmlElement("bitbehaviorRacist")> _
    Public Property bitbehaviorRacist() As Boolean
        Get
            Return _bitbehaviorRacist
        End Get
        Set(ByVal x As Boolean)
            _bitbehaviorRacist = x
        End Set
    End Property
    <XmlElement("bitbehaviorAbusive")> _
    Public Property bitbehaviorAbusive() As Boolean
        Get
            Return _bitbehaviorAbusive
        End Get
        Set(ByVal x As Boolean)
            _bitbehaviorAbusive = x
        End Set
    End Property
    <XmlElement("bitbehaviorThreatening")> _
    Public Property bitbehaviorThreatening() As Boolean
        Get
            Return _bitbehaviorThreatening
        End Get
        Set(ByVal x As Boolean)
            _bitbehaviorThreatening = x
        End Set
    End Property
    <XmlElement("bitbehaviorViolent")> _
    Public Property bitbehaviorViolent() As Boolean
        Get
            Return _bitbehaviorViolent
        End Get
        Set(ByVal x As Boolean)
            _bitbehaviorViolent = x
        End Set
    End Property

    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(ByVal x As Integer)
            _intUserAssignedTo = x
        End Set
    End Property

    <XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal x As Integer)
            _intOperationID = x
        End Set
    End Property

    ''' <summary>
    ''' Declared here, ahead of the status and event properties, although its field is declared near
    ''' the end of the field list; the element name alone decides the mapping.
    ''' </summary>
    <XmlElement("intSourceType")> _
    Public Property intSourceType() As Integer
        Get
            Return _intSourceType
        End Get
        Set(ByVal x As Integer)
            _intSourceType = x
        End Set
    End Property
    <XmlElement("pstrStatus")> _
    Public Property pstrStatus() As String
        Get
            Return _pstrStatus
        End Get
        Set(ByVal x As String)
            _pstrStatus = x
        End Set
    End Property

    <XmlElement("pstrDescCol")> _
    Public Property pstrDescCol() As String
        Get
            Return _pstrDescCol
        End Get
        Set(ByVal x As String)
            _pstrDescCol = x
        End Set
    End Property
    <XmlElement("pintEventDescID")> _
    Public Property pintEventDescID() As Integer
        Get
            Return _pintEventDescID
        End Get
        Set(ByVal x As Integer)
            _pintEventDescID = x
        End Set
    End Property
    <XmlElement("pintEventTypeID")> _
    Public Property pintEventTypeID() As Integer
        Get
            Return _pintEventTypeID
        End Get
        Set(ByVal x As Integer)
            _pintEventTypeID = x
        End Set
    End Property

    ''' <summary>
    ''' Like the behavior flags, an omitted bitPayment reads as False, so False cannot be told apart
    ''' from a missing element.
    ''' </summary>
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal x As Boolean)
            _bitPayment = x
        End Set
    End Property
    <XmlElement("nvSourceTypeDesc")> _
    Public Property nvSourceTypeDesc() As String
        Get
            Return _nvSourceTypeDesc
        End Get
        Set(ByVal x As String)
            _nvSourceTypeDesc = x
        End Set
    End Property
    ''' <summary>
    ''' The locale is kept as a string exactly as sent; this class neither parses nor checks it.
    ''' </summary>
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal x As String)
            _nvLocaleID = x
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to create the object before it
    ''' sets any property.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
