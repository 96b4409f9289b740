Imports System.Web.Services
Imports torriZa.BO

''' <summary>
''' The namespace string qualifies this service's SOAP messages and its generated description. The
''' description text is what the service's help and WSDL pages show.
''' </summary>
<WebService(Namespace:="http://validation.example/", Description:="This web service contains the function to validate a Ticket.")>
Public Class ValidateTicket
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives a Ticket Number and returns Amount to charge and Registration Number if Ticket is valid.")>
    Public Function ValidateTicket(objRequest As ValidateTicketRequest) As ValidateTicketResponse
        ' This instance is replaced by the assignment below, so the caller receives whatever
        ' validateticketEx produces, Nothing included.
        Dim resp As New ValidateTicketResponse
        Dim bo As New torriZa.BO.BO_Ticket
        With bo
            ' The business object reads the ticket number and car registration from this property,
            ' so it must be set before validateticketEx is called.
            .ValidateTicketRequestInfo = objRequest
            ' There is no Catch, so an exception from validation or saving propagates out of the
            ' web method and reaches the client as a SOAP fault. The Finally only guarantees
            ' disposal.
            Try

                resp = .validateticketEx
                ' This runs only after validation returns without throwing. It receives the same
                ' response object that is then returned, so any changes it makes to resp reach the
                ' caller as well.
                .saveReleaseDetails(resp)
            Finally
                ' Because this is in the Finally, the business object is disposed on both success
                ' and failure. The response is returned only after disposal has already happened.
                .Dispose()
            End Try
        End With
        bo = Nothing
        Return resp
    End Function


End Class

''' <summary>
''' The XML names here are lower-case and hyphenated, such as ticket-number and offence-desc, and
''' differ from the property names. The attribute strings, not the properties, fix the wire format.
''' </summary>
<System.Xml.Serialization.XmlRoot("validation-response")>
Public Class ValidateTicketResponse
    Private _strTicketNumber As String
    Private _strValid As String
    Private _strCurrency As String
    Private _strAmount As String
    Private _strLocation As String
    ''' <summary>
    ''' Date is a value type, so dateandtime is always serialized, as DateTime.MinValue when never
    ''' set.
    ''' </summary>
    Private _dtDateAndTime As Date
    Private _strOffenceDescription As String
    Private _strRegNo As String
    Private _strAccount As String
    Private _strLatitude As String
    Private _strLongitude As String
    Private _imgList As System.Collections.Generic.List(Of String)

    <System.Xml.Serialization.XmlElement("ticket-number")>
    Public Property TicketNumber() As String
        Get
            Return _strTicketNumber
        End Get
        Set(ByVal value As String)
            _strTicketNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("valid")>
    Public Property Valid() As String
        Get
            Return _strValid
        End Get
        Set(ByVal value As String)
            _strValid = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("currency")>
    Public Property Currency() As String
        Get
            Return _strCurrency
        End Get
        Set(ByVal value As String)
            _strCurrency = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("amount")>
    Public Property Amount() As String
        Get
            Return _strAmount
        End Get
        Set(ByVal value As String)
            _strAmount = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("location")>
    Public Property Location() As String
        Get
            Return _strLocation
        End Get
        Set(ByVal value As String)
            _strLocation = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dateandtime")>
    Public Property DateAndTime() As Date
        Get
            Return _dtDateAndTime
        End Get
        Set(ByVal value As Date)
            _dtDateAndTime = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("offence-desc")>
    Public Property OffenceDescription() As String
        Get
            Return _strOffenceDescription
        End Get
        Set(ByVal value As String)
            _strOffenceDescription = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("car-registration")>
    Public Property RegNumber() As String
        Get
            Return _strRegNo
        End Get
        Set(ByVal value As String)
            _strRegNo = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("account")>
    Public Property Account() As String
        Get
            Return _strAccount
        End Get
        Set(ByVal value As String)
            _strAccount = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("latitude")>
    Public Property Latitude() As String
        Get
            Return _strLatitude
        End Get
        Set(ByVal value As String)
            _strLatitude = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("longitude")>
    Public Property Longitude() As String
        Get
            Return _strLongitude
        End Get
        Set(ByVal value As String)
            _strLongitude = value
        End Set
    End Property

    ''' <summary>
    ''' The list is serialized as an images element wrapping one image element per string, for
    ''' example two strings give two image children. When the list is Nothing, the images element is
    ''' left out entirely.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute("images"),
        System.Xml.Serialization.XmlArrayItemAttribute("image", GetType(String))>
    Public Property ImageList() As System.Collections.Generic.List(Of String)
        Get
            Return _imgList
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of String))
            _imgList = value
        End Set
    End Property

End Class

''' <summary>
''' The request reuses the ticket-number and car-registration element names from the response. Both
''' of its fields are strings with no initializer and stay Nothing when omitted.
''' </summary>
<System.Xml.Serialization.XmlRoot("validation-request")>
Public Class ValidateTicketRequest
    Private _strTicketNumber As String
    Private _strCarReg As String

    <System.Xml.Serialization.XmlElement("ticket-number")>
    Public Property TicketNumber() As String
        Get
            Return _strTicketNumber
        End Get
        Set(ByVal value As String)
            _strTicketNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("car-registration")>
    Public Property CarRegistration() As String
        Get
            Return _strCarReg
        End Get
        Set(ByVal value As String)
            _strCarReg = value
        End Set
    End Property

End Class
