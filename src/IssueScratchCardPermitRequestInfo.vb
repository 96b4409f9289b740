Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.Common
Imports System.Xml.Serialization

#Region "Xml Serialization Classes"

#Region "Request Class"
''' <summary>
''' XML shape of an issue-scratch-card-permit request. Every property carries an XmlElement with its
''' own wire name, including the underscores in int_ScratchCardTypeID and int_ScratchCardZoneID,
''' which must be kept if a property is renamed. The XmlRoot name applies only when an XmlSerializer
''' writes this object as a document root.
''' </summary>
<Xml.Serialization.XmlRootAttribute("IssueScratchCardPermitRequestInfo")> _
Public Class IssueScratchCardPermitRequestInfo
    ''' <summary>
    ''' Any element absent from the incoming XML leaves its field at the type default. That is 0 for
    ''' Integer, False for Boolean, 0D for Decimal, Nothing for String and DateTime.MinValue for the
    ''' event time.
    ''' </summary>
    Private _intPermitID As Integer
    Private _strNotes As String
    Private _dtEventDateTime As DateTime
    Private _intStageId As Integer
    Private _intReasonID As Integer
    Private _intAttendantID As Integer
    Private _intEventTypeId As Integer
    Private _intEventDescId As Integer
    ''' <summary>
    ''' Boolean elements must read true, false, 1 or 0 in the XML. Any other text makes
    ''' deserialization fail.
    ''' </summary>
    Private _bitOverrideAddressQuota As Boolean
    Private _intBookCount As Integer
    ''' <summary>
    ''' As a Decimal the cost travels as xs:decimal and keeps its scale, so 12.50 arrives as 12.50
    ''' rather than as a binary approximation.
    ''' </summary>
    Private _monSuggestedCost As Decimal
    Private _int_ScratchCardTypeID As Integer
    Private _int_ScratchCardZoneID As Integer
    Private _strBookSeries As String
    Private _intContactID As Integer
    Private _intOrganisationID As Integer
    ''' <summary>
    ''' This class only carries the count; it computes nothing, so readers get whatever value the
    ''' caller sent.
    ''' </summary>
    Private _intCountIssuedToThisAddress As Integer
    Private _nvLocaleId As String

    <Xml.Serialization.XmlElement("nvLocaleId")> _
    Public Property nvLocaleId() As String
        Get
            Return _nvLocaleId
        End Get
        Set(ByVal Value As String)
            _nvLocaleId = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intOrganisationID")> _
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intContactID")> _
    Public Property intContactID() As Integer
        Get
            Return _intContactID
        End Get
        Set(ByVal Value As Integer)
            _intContactID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strBookSeries")> _
    Public Property strBookSeries() As String
        Get
            Return _strBookSeries
        End Get
        Set(ByVal Value As String)
            _strBookSeries = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("int_ScratchCardZoneID")> _
    Public Property int_ScratchCardZoneID() As Integer
        Get
            Return _int_ScratchCardZoneID
        End Get
        Set(ByVal Value As Integer)
            _int_ScratchCardZoneID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("int_ScratchCardTypeID")> _
    Public Property int_ScratchCardTypeID() As Integer
        Get
            Return _int_ScratchCardTypeID
        End Get
        Set(ByVal Value As Integer)
            _int_ScratchCardTypeID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("monSuggestedCost")> _
    Public Property monSuggestedCost() As Decimal
        Get
            Return _monSuggestedCost
        End Get
        Set(ByVal Value As Decimal)
            _monSuggestedCost = Value
        End Set
    End Property

    ''' <summary>
    ''' No range is enforced here: zero or negative book counts deserialize exactly as sent.
    ''' </summary>
    <Xml.Serialization.XmlElement("intBookCount")> _
    Public Property intBookCount() As Integer
        Get
            Return _intBookCount
        End Get
        Set(ByVal Value As Integer)
            _intBookCount = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("bitOverrideAddressQuota")> _
    Public Property bitOverrideAddressQuota() As Boolean
        Get
            Return _bitOverrideAddressQuota
        End Get
        Set(ByVal Value As Boolean)
            _bitOverrideAddressQuota = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intEventDescId")> _
    Public Property intEventDescId() As Integer
        Get
            Return _intEventDescId
        End Get
        Set(ByVal Value As Integer)
            _intEventDescId = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intEventTypeId")> _
    Public Property intEventTypeId() As Integer
        Get
            Return _intEventTypeId
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeId = Value
        End Set
    End Property

    ''' <summary>
    ''' This element is spelled intAttendantID with a capital D, unlike the intAttendantId element
    ''' of the debt and TMA 2004 requests, so clients can't use one spelling for all of them.
    ''' </summary>
    <Xml.Serialization.XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    ''' <summary>
    ''' Here the stage is backed by a true Integer field, unlike the String-backed intStageID of the
    ''' debt and TMA 2004 requests.
    ''' </summary>
    <Xml.Serialization.XmlElement("intStageId")> _
    Public Property intStageId() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property

    ''' <summary>
    ''' An absent dtEventDateTime stays DateTime.MinValue, which can't be told apart from a caller
    ''' sending that value.
    ''' </summary>
    <Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intPermitID")> _
    Public Property intPermitID() As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal Value As Integer)
            _intPermitID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intCountIssuedToThisAddress")> _
    Public Property intCountIssuedToThisAddress() As Integer
        Get
            Return _intCountIssuedToThisAddress
        End Get
        Set(ByVal Value As Integer)
            _intCountIssuedToThisAddress = Value
        End Set
    End Property

End Class
#End Region

#End Region
