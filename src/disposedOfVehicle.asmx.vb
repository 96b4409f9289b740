Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization
Imports torriZa.BO
Imports torriZa.DB_Access

''' <summary>
''' This web service contains the functions to perform the Dispose Of Vehicle action.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://www.torriZa.com/", _
Description:="This web service contains the functions to perform the Dispose Of Vehicle action.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class DisposeOfVehicle
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to perform the Dispose Of Vehicle action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    ''' <param name="objRequest">Receives RequestInfo class object which contains required information to perform thte Dispose Of Vehicle action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.</param>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Dispose Of Vehicle action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function DisposeOfVehicle(ByVal objRequest As DisposeOfVehicleRequestInfo) As DisposeOfVehicleResponseInfo
        Dim objResponse As New DisposeOfVehicleResponseInfo

        Try
            Using objTicket As New BO_Ticket
                With objTicket
                    .DisposeOfVehicleRequestInfo = objRequest
                    .DisposeOfVehicle()
                    objResponse.ErrorCode = .DisposeOfVehicleResponseInfo.ErrorCode
                    objResponse.ErrorMessage = .DisposeOfVehicleResponseInfo.ErrorMessage
                End With
            End Using
        Catch ex As Exception
            objResponse.ErrorCode = Err.Number
            objResponse.ErrorMessage = ex.Message
        End Try

        Return objResponse

    End Function

End Class

<XmlRoot("DisposeOfVehicleRequestInfo")> _
Public Class DisposeOfVehicleRequestInfo
    Private _intTicketID As Integer
    Private _intAttendantId As Integer
    Private _dtEventDateTime As DateTime
    Private _ntxtNotes As String
    Private _intReasonID As Integer
    Private _dcRecalculateCharge As Nullable(Of Decimal)
    Private _intStageId As Integer
    Private _nvLocaleID As String

    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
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

    <XmlElement("ntxtNotes")> Public Property ntxtNotes() As String
        Get
            Return _ntxtNotes
        End Get
        Set(ByVal Value As String)
            _ntxtNotes = Value
        End Set
    End Property

    <XmlElement("dblRecalculateCharge")> Public Property dcRecalculateCharge() As Nullable(Of Decimal)
        Get
            Return _dcRecalculateCharge
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            _dcRecalculateCharge = Value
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

    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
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

End Class

<XmlRoot("DisposeOfVehicleResponseInfo")> _
Public Class DisposeOfVehicleResponseInfo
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

End Class
