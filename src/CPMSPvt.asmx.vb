' Exposes SOAP operations that look up tickets, either by plate details or by ticket number, and
' defines the XML request and response shapes they exchange. Each web method builds an empty
' response, hands the request to a BO_Ticket instance and returns whatever that object produces.
' On any exception it returns the empty response stamped with code 120 and level ERROR instead of
' a fault. The Using block disposes the BO_Ticket on every path, including after the Catch branch.
' XmlElement and XmlArray attributes fix the wire names, which often differ from the property
' names.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://pvt.parkingservice.example/")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class CPMSPvt
    Inherits System.Web.Services.WebService

    <WebMethod>
    Public Function GetPVTs(objRequest As GetPVTsRequest) As GetPVTsResponse
        ' Created up front so the Catch branch has an object to fill. When .GetPVTs throws, the
        ' assignment below never happens and the caller gets this instance, whose PVTList is the
        ' empty list set by its constructor.
        Dim objResponse As New GetPVTsResponse()

        Using objBO = New BO_Ticket()
            With objBO
                Try
                    ' Replaces the placeholder with the object returned by BO_Ticket, so on the
                    ' success path every field comes from that call.
                    objResponse = .GetPVTs(objRequest)
                Catch ex As Exception
                    ' Code 120 is used for both web methods here; the exception detail is not
                    ' passed back, only this fixed message.
                    objResponse.ResponseCode = "120"
                    objResponse.ResponseLevel = "ERROR"
                    objResponse.ResponseMessage = "Failed to get list of PVTs"
                End Try
            End With
        End Using

        Return objResponse
    End Function

    <WebMethod>
    Public Function SearchPVT(objRequest As SearchPVTRequest) As SearchPVTResponse
        ' As in GetPVTs, this is kept as the fallback so a thrown SearchPVT call still yields a
        ' response carrying the error fields.
        Dim objResponse As New SearchPVTResponse()

        Using objBO = New BO_Ticket()
            With objBO
                Try
                    objResponse = .SearchPVT(objRequest)
                Catch ex As Exception
                    objResponse.ResponseCode = "120"
                    objResponse.ResponseLevel = "ERROR"
                    objResponse.ResponseMessage = "Failed to retrieve ticket"
                End Try
            End With
        End Using

        Return objResponse
    End Function

End Class

<System.Xml.Serialization.XmlRoot("GetPVTsRequest")>
Public Class GetPVTsRequest
    ''' <summary>
    ''' The wire names below are plate-oriented: Reg is read from plateNumber, CountryID from
    ''' plateSource, VehicleCategory from plateCategory and Type from plateType. Clients must use
    ''' the element names, not the property names.
    ''' </summary>
    Private _reg As String
    <System.Xml.Serialization.XmlElement("plateNumber")>
    Public Property Reg() As String
        Get
            Return Me._reg
        End Get
        Set(ByVal value As String)
            Me._reg = value
        End Set
    End Property

    Private _countryID As Integer
    <System.Xml.Serialization.XmlElement("plateSource")>
    Public Property CountryID() As Integer
        Get
            Return Me._countryID
        End Get
        Set(ByVal value As Integer)
            Me._countryID = value
        End Set
    End Property

    Private _categoryID As Integer
    <System.Xml.Serialization.XmlElement("plateCategory")>
    Public Property VehicleCategory() As Integer
        Get
            Return Me._categoryID
        End Get
        Set(ByVal value As Integer)
            Me._categoryID = value
        End Set
    End Property

    Private _type As Integer
    <System.Xml.Serialization.XmlElement("plateType")>
    Public Property Type() As Integer
        Get
            Return Me._type
        End Get
        Set(ByVal value As Integer)
            Me._type = value
        End Set
    End Property

    Private _includeClosed As Boolean
    <System.Xml.Serialization.XmlElement("includeClosed")>
    Public Property IncludeClosed() As Boolean
        Get
            Return Me._includeClosed
        End Get
        Set(ByVal value As Boolean)
            Me._includeClosed = value
        End Set
    End Property

    Private _localeID As String
    ''' <summary>
    ''' The element name is LocaleID here, while SearchPVTRequest uses Locale. XmlSerializer matches
    ''' names exactly, so each request type needs its own spelling.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("LocaleID")>
    Public Property LocaleID() As String
        Get
            Return Me._localeID
        End Get
        Set(ByVal value As String)
            Me._localeID = value
        End Set
    End Property
End Class

<System.Xml.Serialization.XmlRoot("GetPVTsResponse")>
Public Class GetPVTsResponse

    Private _strResponseCode As String
    <System.Xml.Serialization.XmlElement("response_code")>
    Public Property ResponseCode() As String
        Get
            Return Me._strResponseCode
        End Get
        Set(ByVal value As String)
            Me._strResponseCode = value
        End Set
    End Property

    Private _strResponseLevel As String
    <System.Xml.Serialization.XmlElement("response_level")>
    Public Property ResponseLevel() As String
        Get
            Return Me._strResponseLevel
        End Get
        Set(ByVal value As String)
            Me._strResponseLevel = value
        End Set
    End Property

    Private _strResponseMessage As String
    <System.Xml.Serialization.XmlElement("response_message")>
    Public Property ResponseMessage() As String
        Get
            Return Me._strResponseMessage
        End Get
        Set(ByVal value As String)
            Me._strResponseMessage = value
        End Set
    End Property

    Private _pvtList As List(Of PVT)
    ''' <summary>
    ''' Serialized as a PVTs wrapper element with one pvt child per item. Inside the list the
    ''' XmlArrayItem name applies rather than the PVT class's XmlRoot name.
    ''' </summary>
    <System.Xml.Serialization.XmlArray("PVTs")>
    <System.Xml.Serialization.XmlArrayItem("pvt", GetType(PVT))>
    Public Property PVTList() As List(Of PVT)
        Get
            Return Me._pvtList
        End Get
        Set(ByVal value As List(Of PVT))
            Me._pvtList = value
        End Set
    End Property

    Public Sub New()
        ' Starting with an empty list means the PVTs element is written even when nothing is found
        ' or the call failed, and callers can add items without a null check.
        PVTList = New List(Of PVT)()
    End Sub
End Class

''' <summary>
''' One ticket row in GetPVTsResponse. Country, category and type are text here, whereas the request
''' sends the plate source, category and type as integers.
''' </summary>
<System.Xml.Serialization.XmlRoot("PVT")>
Public Class PVT
    Private _ticketNumber As String
    <System.Xml.Serialization.XmlElement("pvtNumber")>
    Public Property ticketNumber() As String
        Get
            Return Me._ticketNumber
        End Get
        Set(ByVal value As String)
            Me._ticketNumber = value
        End Set
    End Property

    Private _issuedDate As DateTime
    <System.Xml.Serialization.XmlElement("issueDate")>
    Public Property issuedDate() As DateTime
        Get
            Return Me._issuedDate
        End Get
        Set(ByVal value As DateTime)
            Me._issuedDate = value
        End Set
    End Property

    Private _stage As String
    <System.Xml.Serialization.XmlElement("stage")>
    Public Property stage() As String
        Get
            Return Me._stage
        End Get
        Set(ByVal value As String)
            Me._stage = value
        End Set
    End Property

    Private _vehicleCountry As String
    <System.Xml.Serialization.XmlElement("country")>
    Public Property vehicleCountry() As String
        Get
            Return Me._vehicleCountry
        End Get
        Set(ByVal value As String)
            Me._vehicleCountry = value
        End Set
    End Property

    Private _vehicleCategory As String
    <System.Xml.Serialization.XmlElement("category")>
    Public Property vehicleCategory() As String
        Get
            Return Me._vehicleCategory
        End Get
        Set(ByVal value As String)
            Me._vehicleCategory = value
        End Set
    End Property

    Private _vehicleType As String
    <System.Xml.Serialization.XmlElement("type")>
    Public Property vehicleType() As String
        Get
            Return Me._vehicleType
        End Get
        Set(ByVal value As String)
            Me._vehicleType = value
        End Set
    End Property

    Private _reg As String
    <System.Xml.Serialization.XmlElement("reg")>
    Public Property reg() As String
        Get
            Return Me._reg
        End Get
        Set(ByVal value As String)
            Me._reg = value
        End Set
    End Property

    Private _location As String
    <System.Xml.Serialization.XmlElement("location")>
    Public Property location() As String
        Get
            Return Me._location
        End Get
        Set(ByVal value As String)
            Me._location = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal keeps the amount exact; as a value type it serializes as 0 when never assigned.
    ''' </summary>
    Private _amount As Decimal
    <System.Xml.Serialization.XmlElement("amount")>
    Public Property amount() As Decimal
        Get
            Return Me._amount
        End Get
        Set(ByVal value As Decimal)
            Me._amount = value
        End Set
    End Property

    Private _canBePaid As Boolean
    ''' <summary>
    ''' Stays False when the business layer does not set it.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("canBePaid")>
    Public Property canBePaid() As Boolean
        Get
            Return Me._canBePaid
        End Get
        Set(ByVal value As Boolean)
            Me._canBePaid = value
        End Set
    End Property
End Class

<System.Xml.Serialization.XmlRoot("SearchPVTRequest")>
Public Class SearchPVTRequest
    ''' <summary>
    ''' Unlike GetPVTsRequest, this search is by ticket number alone; the includeClosed element
    ''' carries the same name in both requests.
    ''' </summary>
    Private _ticketNumber As String
    <System.Xml.Serialization.XmlElement("ticketNumber")>
    Public Property TicketNumber() As String
        Get
            Return Me._ticketNumber
        End Get
        Set(ByVal value As String)
            Me._ticketNumber = value
        End Set
    End Property

    Private _includeClosed As Boolean
    <System.Xml.Serialization.XmlElement("includeClosed")>
    Public Property IncludeClosed() As Boolean
        Get
            Return Me._includeClosed
        End Get
        Set(ByVal value As Boolean)
            Me._includeClosed = value
        End Set
    End Property

    Private _locale As String
    <System.Xml.Serialization.XmlElement("Locale")>
    Public Property Locale() As String
        Get
            Return Me._locale
        End Get
        Set(ByVal value As String)
            Me._locale = value
        End Set
    End Property
End Class
