Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization
Imports System.Data.SqlClient

''' <summary>
''' Serves handheld lookups and ticket range checks. Each method creates a BO_HandHeld for the
''' single call and disposes it afterwards.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://services.permits.example/")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class HHQueryWS
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Returns the business object's response on success. On an exception the assignment below
    ''' never completes, so the empty preallocated response comes back with only statusMessage set;
    ''' for example, an exception message of "Timeout expired" becomes "HHQueryWS Failure: Timeout
    ''' expired".
    ''' </summary>
    <WebMethod()>
    Public Function getDataForHandheld(objRequest As HHQueryWSRequest) As HHQueryWSResponse

        Dim returnVal As New HHQueryWSResponse

        ' Using disposes the business object whether the call returns or throws, and the Try
        ' inside it keeps the exception from escaping.
        Using _objHandHeldBO As New BO_HandHeld
            Try
                returnVal = _objHandHeldBO.getDataForHandheld(objRequest)
            Catch ex As Exception
                returnVal.statusMessage = "HHQueryWS Failure: " + ex.Message
            End Try
        End Using

        Return returnVal
    End Function

    ''' <summary>
    ''' Has no Try, so any exception from validateTicketRangeAllocation reaches the caller as a SOAP
    ''' fault after the Using block disposes the business object. On success the preallocated
    ''' response is discarded in favour of the one returned.
    ''' </summary>
    <WebMethod()>
    Public Function ValidateTicketRangeAllocation(ByVal objRequest As ValidateTicketRangeRequest) As ValidateTicketRangeResponse
        Dim objResponse As New ValidateTicketRangeResponse

        Using _objHandHeldBO As New BO_HandHeld
            objResponse = _objHandHeldBO.validateTicketRangeAllocation(objRequest)

        End Using

        Return objResponse

    End Function
End Class

''' <summary>
''' Lookup keys sent by a handheld; an omitted element leaves its property at 0.
''' </summary>
<XmlRoot("HHQueryWSRequest")>
Public Class HHQueryWSRequest
    Private _countryID As Integer
    Private _categoryID As Integer
    Private _typeID As Integer
    Private _locationID As Integer
    Private _attendantID As Integer

    <XmlElement("countryID")>
    Public Property countryID() As Integer
        Get
            Return _countryID
        End Get
        Set(ByVal value As Integer)
            _countryID = value
        End Set
    End Property

    <XmlElement("categoryID")>
    Public Property categoryID() As Integer
        Get
            Return _categoryID
        End Get
        Set(ByVal value As Integer)
            _categoryID = value
        End Set
    End Property

    <XmlElement("typeID")>
    Public Property typeID() As Integer
        Get
            Return _typeID
        End Get
        Set(ByVal value As Integer)
            _typeID = value
        End Set
    End Property

    <XmlElement("locationID")>
    Public Property locationID() As Integer
        Get
            Return _locationID
        End Get
        Set(ByVal value As Integer)
            _locationID = value
        End Set
    End Property

    <XmlElement("attendantID")>
    Public Property attendantID() As Integer
        Get
            Return _attendantID
        End Get
        Set(ByVal value As Integer)
            _attendantID = value
        End Set
    End Property

End Class

''' <summary>
''' Text results of a handheld lookup. Properties stay Nothing unless the business object sets them,
''' and XmlSerializer then leaves their elements out.
''' </summary>
<XmlRoot("HHQueryWSResponse")>
Public Class HHQueryWSResponse
    Private _country As String
    Private _category As String
    Private _type As String
    Private _permitZone As String
    Private _locationName As String
    Private _statusMessage As String
    Private _attendantName As String

    <XmlElement("country")>
    Public Property country() As String
        Get
            Return _country
        End Get
        Set(ByVal value As String)
            _country = value
        End Set
    End Property

    <XmlElement("category")>
    Public Property category() As String
        Get
            Return _category
        End Get
        Set(ByVal value As String)
            _category = value
        End Set
    End Property

    <XmlElement("type")>
    Public Property type() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
        End Set
    End Property

    <XmlElement("permitZone")>
    Public Property permitZone() As String
        Get
            Return _permitZone
        End Get
        Set(ByVal value As String)
            _permitZone = value
        End Set
    End Property

    <XmlElement("locationName")>
    Public Property locationName() As String
        Get
            Return _locationName
        End Get
        Set(ByVal value As String)
            _locationName = value
        End Set
    End Property

    <XmlElement("statusMessage")>
    Public Property statusMessage() As String
        Get
            Return _statusMessage
        End Get
        Set(ByVal value As String)
            _statusMessage = value
        End Set
    End Property

    <XmlElement("attendantName")>
    Public Property attendantName() As String
        Get
            Return _attendantName
        End Get
        Set(ByVal value As String)
            _attendantName = value
        End Set
    End Property

End Class

#Region "Handheld Ticket Range Validation"
''' <summary>
''' Uses hyphenated XML names that differ from the property names, so clients must send
''' user-login-name, handheld-id and organisation-id inside ticket-range-validation-request.
''' </summary>
<XmlRoot("ticket-range-validation-request")>
Public Class ValidateTicketRangeRequest

    Private _HandHeldId As String
    Private _attendant As String
    Private _OrganisationId As Integer

    <XmlElement("user-login-name")>
    Public Property Attendant() As String
        Get
            Return _attendant
        End Get
        Set(ByVal value As String)
            _attendant = value
        End Set
    End Property

    <XmlElement("handheld-id")>
    Public Property Handheld() As String
        Get
            Return _HandHeldId
        End Get
        Set(ByVal value As String)
            _HandHeldId = value
        End Set
    End Property

    <XmlElement("organisation-id")>
    Public Property OrganisationId() As Integer
        Get
            Return _OrganisationId
        End Get
        Set(ByVal value As Integer)
            _OrganisationId = value
        End Set
    End Property


End Class

''' <summary>
''' Valid is a String, not a Boolean, so whatever text the business object sets is passed unchanged
''' to the valid element.
''' </summary>
<XmlRoot("ticket-range-validation-response")>
Public Class ValidateTicketRangeResponse
    Private _valid As String
    <XmlElement("valid")>
    Public Property Valid() As String
        Get
            Return _valid
        End Get
        Set(ByVal value As String)
            _valid = value
        End Set
    End Property

End Class

#End Region
