Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports torriZa.DB_Access
Imports torriZa.BO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' This web service contains the function to perform Vehicle Removed and En-route TO Pound.
''' </summary>
<WebService(Namespace:="http://www.torriza.com/", _
Description:="This web service contains the function to perform Vehicle Removed and En-route TO Pound.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class VehicleRemoved
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object who contains required information to perform Vehicle Removed and En-route TO Pound,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Vehicle Removed and En-route TO Pound,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function VehicleRemoveAndEnroute(ByVal objRequest As VehicleRemovedRequestInfo) As VehicleRemovedResponseInfo
        ' Each reply starts with empty ErrorCode and ErrorMessage from its constructor, and a new
        ' BO_Ticket is created for each call.
        Dim objResponse As New VehicleRemovedResponseInfo
        Dim objTicket As New BO_Ticket()

        With objTicket
            ' VehicleRemovedAndEnroute takes no arguments, so the request is handed over through
            ' this property, which must be set before that call.
            .VehicleRemovedRequestInfo = objRequest

            Try
                ' The web method is named VehicleRemoveAndEnroute, but the business method it
                ' calls is VehicleRemovedAndEnroute. Callers bind to the first name and this line
                ' to the second, so renaming either one affects different code.
                .VehicleRemovedAndEnroute()
                ' Only the two strings are copied from the business object's reply, so the
                ' returned object is this service's own instance. If that reply were Nothing, the
                ' access would throw and the catch would report it.
                objResponse.ErrorCode = objTicket.VehicleRemovedResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.VehicleRemovedResponseInfo.ErrorMessage

            Catch ex As Exception
                ' On the exception path, Err.Number is stored as text and the exception message is
                ' kept, so a normal reply is returned instead of a fault reaching the client.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With
        ' Dropping the reference does not affect the returned reply, which holds only copied
        ' strings.
        objTicket = Nothing
        Return objResponse

    End Function

End Class

''' <summary>
''' This class defines the parameters of the VehicleRemovedResponseInfo class
''' </summary>
<XmlRoot("VehicleRemovedResponseInfo")> _
Public Class VehicleRemovedResponseInfo

    ''' <summary>
    ''' Both fields start as empty strings through the constructor below.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property


    ''' <summary>
    ''' Intializes a new instance of the VehicleRemovedResponseInfo class with no data.
    ''' </summary>
    Public Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""

    End Sub
End Class

''' <summary>
''' This is the input for the remove-and-en-route action, created and filled by the XML serializer,
''' which needs the public parameterless constructor declared at the end of the class.
''' </summary>
<XmlRoot("VehicleRemovedRequestInfo")> _
Public Class VehicleRemovedRequestInfo
    ''' <summary>
    ''' The integer IDs read as 0 when their elements are omitted, so 0 reaches the business object
    ''' unchanged for an absent ticket, attendant, reason, pound or enforcement vehicle.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    ''' <summary>
    ''' dtEventDateTime becomes DateTime.MinValue if omitted, while strNotes and nvLocaleID stay
    ''' Nothing.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    ''' <summary>
    ''' monAdditionalCharge is a Decimal, read from the XML as an exact decimal value, and is 0 when
    ''' not sent.
    ''' </summary>
    Private _monAdditionalCharge As Decimal
    Private _intReasonID As Integer
    Private _intAssignedPound As Integer
    Private _intAssignedEnforcementVehicle As Integer
    Private _nvLocaleID As String

    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantID")> Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("strNotes")> Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    <XmlElement("monAdditionalCharge")> Public Property monAdditionalCharge() As Decimal
        Get
            Return _monAdditionalCharge
        End Get
        Set(ByVal Value As Decimal)
            _monAdditionalCharge = Value
        End Set
    End Property

    ''' <summary>
    ''' The properties follow a different order from the fields. Each element name comes from its
    ''' attribute, so renaming a property leaves the wire format unchanged.
    ''' </summary>
    <XmlElement("intAssignedEnforcementVehicle")> Public Property intAssignedEnforcementVehicle() As Integer
        Get
            Return _intAssignedEnforcementVehicle
        End Get
        Set(ByVal Value As Integer)
            _intAssignedEnforcementVehicle = Value
        End Set
    End Property

    <XmlElement("intAssignedPound")> Public Property intAssignedPound() As Integer
        Get
            Return _intAssignedPound
        End Get
        Set(ByVal Value As Integer)
            _intAssignedPound = Value
        End Set
    End Property

    <XmlElement("intReasonID")> Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <XmlElement("nvLocaleID")> Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
    ''' <summary>
    ''' Intializes a new instance of the VehicleRemovedRequestInfo class with no data.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
