Imports System.Xml.Serialization
Imports System.Web.Script.Serialization

''' <summary>
''' Event message carrying attendant, ticket, stage and event time, plus the vehicle owner's name,
''' five address lines, country, post code, and vehicle make and model. Each property maps to an XML
''' element of the same name.
''' </summary>
<XmlRoot("NVDFEventRequestInfo")> Public Class NVDFEventRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As Date
    Private _intOrganisationID As Integer
    ''' <summary>
    ''' The owner's address is split into five free-text lines plus a separate country and post
    ''' code. None of these are validated or combined here.
    ''' </summary>
    Private _nv_VehicleOwnerName As String
    Private _nv_VehicleOwnerAddr1 As String
    Private _nv_VehicleOwnerAddr2 As String
    Private _nv_VehicleOwnerAddr3 As String
    Private _nv_VehicleOwnerAddr4 As String
    Private _nv_VehicleOwnerAddr5 As String
    Private _nv_VehicleOwnerCountry As String
    Private _nv_VehicleOwnerPostCode As String
    ''' <summary>
    ''' Make and model are plain strings passed through unchanged.
    ''' </summary>
    Private _nv_LAMake As String
    Private _nv_LAModel As String

    <XmlElement("nv_LAModel")> Public Property nv_LAModel() As String
        Get
            Return _nv_LAModel
        End Get
        Set(ByVal value As String)
            _nv_LAModel = value
        End Set
    End Property

    <XmlElement("nv_LAMake")> Public Property nv_LAMake() As String
        Get
            Return _nv_LAMake
        End Get
        Set(ByVal value As String)
            _nv_LAMake = value
        End Set
    End Property

    <XmlElement("nv_VehicleOwnerPostCode")> Public Property nv_VehicleOwnerPostCode() As String
        Get
            Return _nv_VehicleOwnerPostCode
        End Get
        Set(ByVal value As String)
            _nv_VehicleOwnerPostCode = value
        End Set
    End Property

    <XmlElement("nv_VehicleOwnerCountry")> Public Property nv_VehicleOwnerCountry() As String
        Get
            Return _nv_VehicleOwnerCountry
        End Get
        Set(ByVal value As String)
            _nv_VehicleOwnerCountry = value
        End Set
    End Property

    <XmlElement("nv_VehicleOwnerAddr5")> Public Property nv_VehicleOwnerAddr5() As String
        Get
            Return _nv_VehicleOwnerAddr5
        End Get
        Set(ByVal value As String)
            _nv_VehicleOwnerAddr5 = value
        End Set
    End Property

    <XmlElement("nv_VehicleOwnerAddr4")> Public Property nv_VehicleOwnerAddr4() As String
        Get
            Return _nv_VehicleOwnerAddr4
        End Get
        Set(ByVal value As String)
            _nv_VehicleOwnerAddr4 = value
        End Set
    End Property

    <XmlElement("nv_VehicleOwnerAddr3")> Public Property nv_VehicleOwnerAddr3() As String
        Get
            Return _nv_VehicleOwnerAddr3
        End Get
        Set(ByVal value As String)
            _nv_VehicleOwnerAddr3 = value
        End Set
    End Property

    <XmlElement("nv_VehicleOwnerAddr2")> Public Property nv_VehicleOwnerAddr2() As String
        Get
            Return _nv_VehicleOwnerAddr2
        End Get
        Set(ByVal value As String)
            _nv_VehicleOwnerAddr2 = value
        End Set
    End Property

    <XmlElement("nv_VehicleOwnerAddr1")> Public Property nv_VehicleOwnerAddr1() As String
        Get
            Return _nv_VehicleOwnerAddr1
        End Get
        Set(ByVal value As String)
            _nv_VehicleOwnerAddr1 = value
        End Set
    End Property

    <XmlElement("nv_VehicleOwnerName")> Public Property nv_VehicleOwnerName() As String
        Get
            Return _nv_VehicleOwnerName
        End Get
        Set(ByVal value As String)
            _nv_VehicleOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' This class spells the element intOrganisationID, while EditUserRequestInfo uses
    ''' intOrganizationID. A client must use each class's own spelling, or the value stays 0.
    ''' </summary>
    <XmlElement("intOrganisationID")> Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal value As Integer)
            _intOrganisationID = value
        End Set
    End Property
    ''' <summary>
    ''' The element name is intAttendantId, with a lower-case d, unlike intAttendantID in the other
    ''' request classes. XML names are case-sensitive, so any other spelling leaves the value at 0.
    ''' </summary>
    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    ''' <summary>
    ''' intTicketID is 0 when its element is missing; nothing in this class rejects that.
    ''' </summary>
    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property
    ''' <summary>
    ''' Serialized as xs:dateTime. A missing element leaves Date.MinValue.
    ''' </summary>
    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property
End Class
