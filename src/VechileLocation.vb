' Exposes a SOAP web method that records a vehicle as moved to another location for a ticket,
' delegating the work to torriZa.BO.BO_Ticket. The web method sets the request on the ticket
' object, calls its VehicleMovedToAnotherLocation, and copies the error code and message from the
' ticket's response into a new response. The request class carries the ticket, attendant, reason,
' notes, event time, stage, additional charge, codes for the assigned pound and enforcement
' vehicle, a first-time flag and a locale. The response starts with empty strings so both fields
' are always serialized.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.Web.Services.WebService(Namespace:="http://www.parkingservices.example/", _
Description:="This web service contains the function for Vehicle Moved To Another Location.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class VehicleMovedToAnotherLocation
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Results reach the caller only through the two copied fields. The ticket object's response
    ''' must be populated by the call, or the read-back throws and the Catch reports that exception.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to Vehicle Moved To Another location for the ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function VehicleMovedToAnotherLocation(ByVal objRequest As VehicleMovedToAnotherLocationRequestInfo) As VehicleMovedToAnotherLocationResponseInfo

        Dim objResponse As New VehicleMovedToAnotherLocationResponseInfo()
        Dim objTicket As New torriZa.BO.BO_Ticket

        With objTicket
            ' This assignment is outside the Try, so an exception from it is not turned into an
            ' error code.
            .VehicleMovedToAnotherLocationRequestInfo = objRequest
            Try

                ' The leading dot resolves against objTicket through the With block, the same as
                ' writing objTicket explicitly.
                .VehicleMovedToAnotherLocation()
                objResponse.ErrorCode = .VehicleMovedToAnotherLocationResponseInfo.ErrorCode
                objResponse.ErrorMessage = .VehicleMovedToAnotherLocationResponseInfo.ErrorMessage

            Catch ex As Exception
                ' The number comes from the VB Err object for the caught exception and is stored
                ' as a String.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try


        End With
        objTicket = Nothing
        Return objResponse

    End Function

End Class

<System.Xml.Serialization.XmlRoot("VehicleMovedToAnotherLocationResponseInfo")> _
Public Class VehicleMovedToAnotherLocationResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <System.Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Both fields are initialized so XmlSerializer writes empty elements rather than omitting them
    ''' when no value is set.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class

''' <summary>
''' Properties map one-to-one to elements of the same name. An element missing from the request
''' leaves the type default: 0, False, DateTime.MinValue, or Nothing for strings.
''' </summary>
<System.Xml.Serialization.XmlRoot("VehicleMovedToAnotherLocationRequestInfo")> _
Public Class VehicleMovedToAnotherLocationRequestInfo
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intReasonID As Integer
    Private _strNotes As String
    Private _dtEventDateTime As DateTime
    Private _intStageID As Integer
    Private _monAdditionalCharge As Decimal
    Private _nvVSRCode As String
    Private _intAssignedPound As Integer
    Private _intAssignedEnforcementVehicle As Integer
    Private _bitFirstTime As Boolean
    Private _nvLocaleID As String

    <System.Xml.Serialization.XmlElement("intAssignedEnforcementVehicle")> _
    Public Property intAssignedEnforcementVehicle() As Integer
        Get
            intAssignedEnforcementVehicle = _intAssignedEnforcementVehicle
        End Get
        Set(ByVal Value As Integer)
            _intAssignedEnforcementVehicle = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAssignedPound")> _
    Public Property intAssignedPound() As Integer
        Get
            intAssignedPound = _intAssignedPound
        End Get
        Set(ByVal Value As Integer)
            _intAssignedPound = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvVSRCode")> _
    Public Property nvVSRCode() As String
        Get
            nvVSRCode = _nvVSRCode
        End Get
        Set(ByVal Value As String)
            _nvVSRCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as xs:decimal, so the amount keeps exact decimal digits rather than binary
    ''' floating point.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("monAdditionalCharge")> _
    Public Property monAdditionalCharge() As Decimal
        Get
            monAdditionalCharge = _monAdditionalCharge
        End Get
        Set(ByVal Value As Decimal)
            _monAdditionalCharge = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            intAttendantID = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            strNotes = _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Read as xs:boolean, which accepts true, false, 1 or 0. An absent element leaves False.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("bitFirstTime")> _
    Public Property bitFirstTime() As Boolean
        Get
            bitFirstTime = _bitFirstTime
        End Get
        Set(ByVal Value As Boolean)
            _bitFirstTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Carried as free text, with no format check on this side.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            nvLocaleID = _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property

End Class
