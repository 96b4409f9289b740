' Carries the input of the GenerateEvent web method, which assigns it to
' BO_Events.GenerateEventRequestInfo before calling GenerateEvent. It holds no logic: each public
' property wraps one private field. Each property's XmlElement string, not the property name, is
' the element name that XmlSerializer matches, and the match is case-sensitive. An element missing
' from the request leaves Integer and Decimal fields at 0, Boolean fields at False and String
' fields at Nothing.
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' XmlRoot sets the element name used when an instance is serialized as a document root, so
''' renaming the class leaves the XML unchanged as long as this string stays.
''' </summary>
<XmlRoot("GenerateEventRequestInfo")> _
Public Class GenerateEventRequestInfo

    <XmlElement("intObjectID")> _
    Public Property intObjectID() As Integer
        Get
            Return _intObjectID
        End Get
        Set(ByVal value As Integer)
            _intObjectID = value
        End Set
    End Property
    Private _intObjectID As Integer

    <XmlElement("intAttendantID")> _
        Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    Private _intAttendantID As Integer

    <XmlElement("intOrganisation")> _
    Public Property intOrganisation() As Integer
        Get
            Return _intOrganisation
        End Get
        Set(ByVal value As Integer)
            _intOrganisation = value
        End Set
    End Property
    Private _intOrganisation As Integer

    ''' <summary>
    ''' Free-form string with no check here; any value, including Nothing, reaches BO_Events
    ''' unchanged.
    ''' </summary>
    <XmlElement("nvOperation")> _
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal value As String)
            _nvOperation = value
        End Set
    End Property
    Private _nvOperation As String


    <XmlElement("nvFormName")> _
        Public Property nvFormName() As String
        Get
            Return _nvFormName
        End Get
        Set(ByVal value As String)
            _nvFormName = value
        End Set
    End Property
    Private _nvFormName As String


    <XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property
    Private _nvStatus As String

    <XmlElement("nvDescCol")> _
        Public Property nvDescCol() As String
        Get
            Return _nvDescCol
        End Get
        Set(ByVal value As String)
            _nvDescCol = value
        End Set
    End Property
    Private _nvDescCol As String

    ''' <summary>
    ''' Decimal holds base-ten amounts exactly, so 0.25 plus 0.50 is stored and serialized as 0.75
    ''' with no binary rounding error.
    ''' </summary>
    <XmlElement("monAmount")> _
        Public Property monAmount() As Decimal
        Get
            Return _monAmount
        End Get
        Set(ByVal value As Decimal)
            _monAmount = value
        End Set
    End Property
    Private _monAmount As Decimal

    ''' <summary>
    ''' Independent of monAmount; nothing in the class derives one from the other, so a sender must
    ''' supply both.
    ''' </summary>
    <XmlElement("monBalance")> _
        Public Property monBalance() As Decimal
        Get
            Return _monBalance
        End Get
        Set(ByVal value As Decimal)
            _monBalance = value
        End Set
    End Property
    Private _monBalance As Decimal

    ''' <summary>
    ''' Read as xs:boolean, so "true" or "1" gives True, and a missing element leaves False.
    ''' </summary>
    <XmlElement("bitPayment")> _
        Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property
    Private _bitPayment As Boolean


    ''' <summary>
    ''' The element names here are intEventDesc and intEventType, while payPCNRequestInfo uses
    ''' intEventDescID and intEventTypeID, so values moved between the two classes must be mapped
    ''' property by property.
    ''' </summary>
    <XmlElement("intEventDesc")> _
        Public Property intEventDesc() As Integer
        Get
            Return _intEventDesc
        End Get
        Set(ByVal value As Integer)
            _intEventDesc = value
        End Set
    End Property
    Private _intEventDesc As Integer

    <XmlElement("intEventType")> _
        Public Property intEventType() As Integer
        Get
            Return _intEventType
        End Get
        Set(ByVal value As Integer)
            _intEventType = value
        End Set
    End Property
    Private _intEventType As Integer

    <XmlElement("intReasonID")> _
        Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
    Private _intReasonID As Integer

    <XmlElement("strNotes")> _
        Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
    Private _strNotes As String


    <XmlElement("intSourceType")> _
        Public Property intSourceType() As Integer
        Get
            Return _intSourceType
        End Get
        Set(ByVal value As Integer)
            _intSourceType = value
        End Set
    End Property
    Private _intSourceType As Integer

    ''' <summary>
    ''' XmlSerializer writes elements in declaration order, so reordering these properties changes
    ''' the order of the XML it produces.
    ''' </summary>
    <XmlElement("intBatchID")> _
        Public Property intBatchID() As Integer
        Get
            Return _intBatchID
        End Get
        Set(ByVal value As Integer)
            _intBatchID = value
        End Set
    End Property
    Private _intBatchID As Integer

End Class
