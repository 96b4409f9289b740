Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://torriza.example/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class HHgetPVTData
    Inherits System.Web.Services.WebService
 
    ''' <summary>
    ''' Searches existing PVTs by registration number.
    ''' </summary>
    ''' <param name="objRequest">The object that contains the search criteria.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <WebMethod()> _
    Public Function HHgetPVTsByReg(ByVal objRequest As HHGetPVTsRequest) As HHGetPVTsResponse
        Dim response As New HHGetPVTsResponse()

        Using objTicket As New BO_Ticket()
            With objTicket
                Try
                    response = .HHGetPVTs(objRequest)
                Catch ex As Exception
                    response.ResponseCode = 120
                    response.ResponseLevel = "ERROR"
                    response.ResponseMessage = "Failed to get list of PVTs"
                End Try
            End With
        End Using

        Return response
    End Function

End Class

<System.Xml.Serialization.XmlRoot("HHGetPVTsRequest")> _
Public Class HHGetPVTsRequest

#Region "Attributes"
    Private _plateNumber As String
    Private _vehicleCountryID As Integer
    Private _vehicleCategoryID As Integer
    Private _vehicleTypeID As Integer
    Private _includeClosed As Boolean
    Private _locale As String
    Private _operation As String

#End Region

#Region "Getter and Setters"
    ''' <summary>
    ''' Registration number entered by user
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("plateNumber")> _
    Public Property plateNumber() As String
        Get
            Return _plateNumber
        End Get
        Set(ByVal value As String)
            _plateNumber = value
        End Set
    End Property

    ''' <summary>
    ''' ID of the vehicle country
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("vehicleCountryID")> _
    Public Property vehicleCountryID() As Integer
        Get
            Return _vehicleCountryID
        End Get
        Set(ByVal value As Integer)
            _vehicleCountryID = value
        End Set
    End Property

    ''' <summary>
    ''' ID of the vehicle category
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("vehicleCategoryID")> _
    Public Property vehicleCategoryID() As Integer
        Get
            Return _vehicleCategoryID
        End Get
        Set(ByVal value As Integer)
            _vehicleCategoryID = value
        End Set
    End Property

    ''' <summary>
    ''' ID of the vehicle type.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("vehicleTypeID")> _
    Public Property vehicleTypeID() As Integer
        Get
            Return _vehicleTypeID
        End Get
        Set(ByVal value As Integer)
            _vehicleTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Flag to indicate if the closed PVT should inculded in search.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("includeClosed")> _
    Public Property IncludeClosed() As Boolean
        Get
            Return _includeClosed
        End Get
        Set(ByVal value As Boolean)
            _includeClosed = value
        End Set
    End Property

    ''' <summary>
    ''' Localisation details
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("locale")> _
    Public Property locale() As String
        Get
            Return _locale
        End Get
        Set(ByVal value As String)
            _locale = value
        End Set
    End Property


    ''' <summary>
    ''' The name of the operation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("operation")> _
    Public Property operation() As String
        Get
            Return _operation
        End Get
        Set(ByVal value As String)
            _operation = value
        End Set
    End Property

#End Region


End Class

<System.Xml.Serialization.XmlRoot("HHGetPVTsResponse")> _
Public Class HHGetPVTsResponse

#Region "Attributes"
    Private _strResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String
    Private _HHpvtList As List(Of HHPVT)
#End Region

#Region "Getters and Setters"

    ''' <summary>
    ''' The response code.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("response_code")> _
    Public Property ResponseCode() As String
        Get
            Return _strResponseCode
        End Get
        Set(ByVal value As String)
            _strResponseCode = value
        End Set
    End Property


    ''' <summary>
    ''' The states in which the action's level.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("response_level")> _
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal value As String)
            _strResponseLevel = value
        End Set
    End Property

    ''' <summary>
    ''' The response message which readable format 'OK","ERROR", etc.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("response_message")> _
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal value As String)
            _strResponseMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the list of PVTs.
    ''' </summary>
    ''' <value></value>
    ''' <returns>The PVT collection.</returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlArray("PVTs"), _
        System.Xml.Serialization.XmlArrayItem("pvt", GetType(HHPVT))> _
    Public Property HHPVTList() As List(Of HHPVT)
        Get
            Return _HHpvtList
        End Get
        Set(ByVal value As List(Of HHPVT))
            _HHpvtList = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        HHPVTList = New List(Of HHPVT)()
    End Sub

End Class


<System.Xml.Serialization.XmlRoot("HHPVT")> _
Public Class HHPVT

#Region "Attributes"

    Private _pvtNumber As String
    Private _issuedDate As DateTime
    Private _stage As String
    Private _stageID As Integer
    Private _vehicleCountry As String
    Private _plateNumber As String
    Private _vehicleCategory As String
    Private _vehicleType As String
    Private _location As String
    Private _amount As Decimal
    Private _canBePaid As Boolean

#End Region


#Region "Getters and Setters"

    ''' <summary>
    ''' PVT number
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("pvtNumber")> _
      Public Property pvtNumber() As String
        Get
            Return _pvtNumber
        End Get
        Set(ByVal value As String)
            _pvtNumber = value
        End Set
    End Property

    ''' <summary>
    ''' PVT issued date
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("issueDate")> _
    Public Property issuedDate() As DateTime
        Get
            Return _issuedDate
        End Get
        Set(ByVal value As DateTime)
            _issuedDate = value
        End Set
    End Property

    ''' <summary>
    ''' The current stage in which the the pvt action's level.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("stage")> _
   Public Property stage() As String
        Get
            Return _stage
        End Get
        Set(ByVal value As String)
            _stage = value
        End Set
    End Property

    ''' <summary>
    ''' The current stage ID in which the the pvt action's level.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("stageID")> _
    Public Property stageID() As Integer
        Get
            Return _stageID
        End Get
        Set(ByVal value As Integer)
            _stageID = value
        End Set
    End Property


    ''' <summary>
    ''' PVT vehicle country
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("vehicleCountry")> _
    Public Property vehicleCountry() As String
        Get
            Return _vehicleCountry
        End Get
        Set(ByVal value As String)
            _vehicleCountry = value
        End Set
    End Property

    ''' <summary>
    ''' PVT category: private or commercial
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("vehicleCategory")> _
    Public Property vehicleCategory() As String
        Get
            Return _vehicleCategory
        End Get
        Set(ByVal value As String)
            _vehicleCategory = value
        End Set
    End Property

    ''' <summary>
    ''' PVT vehcile type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("vehicleType")> _
    Public Property vehicleType() As String
        Get
            Return _vehicleType
        End Get
        Set(ByVal value As String)
            _vehicleType = value
        End Set
    End Property

    ''' <summary>
    ''' PVT vehicle plate number
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("plateNumber")> _
    Public Property plateNumber() As String
        Get
            Return _plateNumber
        End Get
        Set(ByVal value As String)
            _plateNumber = value
        End Set
    End Property

    ''' <summary>
    ''' ID of the location where the PVT was issued.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("location")> _
    Public Property location() As String
        Get
            Return _location
        End Get
        Set(ByVal value As String)
            _location = value
        End Set
    End Property

    ''' <summary>
    ''' The PVT amount.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("amount")> _
    Public Property amount() As Decimal
        Get
            Return _amount
        End Get
        Set(ByVal value As Decimal)
            _amount = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the flag if this PVT can be paid
    ''' </summary>
    ''' <value></value>
    ''' <returns>True if this PVT can be paid. Otherwise false.</returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("canBePaid")> _
    Public Property canBePaid() As Boolean
        Get
            Return _canBePaid
        End Get
        Set(ByVal value As Boolean)
            _canBePaid = value
        End Set
    End Property

#End Region
   
End Class
