Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports torriZa.BO
Imports torriZa.DB_Access
Imports System.Xml.Serialization

''' <summary>
''' This is the reply shape for a ticket search, carrying a response code, level and message plus
''' details of the ticket found. Several XML element names differ from the property names, so
''' clients see the attribute names, not the properties.
''' </summary>
<System.Xml.Serialization.XmlRoot("SearchPVTResponse")> _
Public Class SearchPVTResponse

    ''' <summary>
    ''' These three fields are serialized as response_code, response_level and response_message.
    ''' </summary>
    Private _strResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String

    ''' <summary>
    ''' Strings that are Nothing are left out of the XML by the serializer. The date, amount and
    ''' flag are value types, so they always appear, as DateTime.MinValue, 0 and false when never
    ''' set.
    ''' </summary>
    Private _ticketNumber As String
    Private _issuedDate As DateTime
    Private _stage As String
    Private _vehicleCountry As String
    Private _reg As String
    Private _vehicleCategory As String
    Private _vehicleType As String
    Private _location As String
    Private _amount As Decimal
    Private _canBePaid As Boolean

    <System.Xml.Serialization.XmlElement("response_code")> Public Property ResponseCode() As String
        Get
            Return _strResponseCode
        End Get
        Set(ByVal Value As String)
            _strResponseCode = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("response_level")> Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal Value As String)
            _strResponseLevel = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("response_message")> Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal Value As String)
            _strResponseMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' This is serialized as pvtNumber, not ticketNumber, so renaming the property keeps the wire
    ''' name.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("pvtNumber")> Public Property ticketNumber() As String
        Get
            Return _ticketNumber
        End Get
        Set(ByVal Value As String)
            _ticketNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' This is emitted as issueDate, and as a DateTime it is written even when unset.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("issueDate")> Public Property issuedDate() As DateTime
        Get
            Return _issuedDate
        End Get
        Set(ByVal Value As DateTime)
            _issuedDate = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("stage")> Public Property stage() As String
        Get
            Return _stage
        End Get
        Set(ByVal Value As String)
            _stage = Value
        End Set
    End Property

    ''' <summary>
    ''' The element names for the three vehicle fields are country, category and type, shorter than
    ''' their property names.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("country")> Public Property vehicleCountry() As String
        Get
            Return _vehicleCountry
        End Get
        Set(ByVal Value As String)
            _vehicleCountry = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("category")> Public Property vehicleCategory() As String
        Get
            Return _vehicleCategory
        End Get
        Set(ByVal Value As String)
            _vehicleCategory = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("type")> Public Property vehicleType() As String
        Get
            Return _vehicleType
        End Get
        Set(ByVal Value As String)
            _vehicleType = Value
        End Set
    End Property

    ''' <summary>
    ''' reg is declared after type here, although its field sits between the country and category
    ''' fields. The element name is set by the attribute either way.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("reg")> Public Property reg() As String
        Get
            Return _reg
        End Get
        Set(ByVal Value As String)
            _reg = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("location")> Public Property location() As String
        Get
            Return _location
        End Get
        Set(ByVal Value As String)
            _location = Value
        End Set
    End Property

    ''' <summary>
    ''' amount is a Decimal, so it serializes as an exact decimal value and reads 0 when never set.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("amount")> Public Property amount() As Decimal
        Get
            Return _amount
        End Get
        Set(ByVal Value As Decimal)
            _amount = Value
        End Set
    End Property

    ''' <summary>
    ''' canBePaid cannot be absent from the XML; an unset value is written as false.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("canBePaid")> Public Property canBePaid() As Boolean
        Get
            Return _canBePaid
        End Get
        Set(ByVal Value As Boolean)
            _canBePaid = Value
        End Set
    End Property
End Class
