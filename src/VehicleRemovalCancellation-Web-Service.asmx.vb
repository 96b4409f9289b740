Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the Vehicle Removal Cancellation action.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class VehicleRemovalCancellation
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Follows the same pattern as changeState: it assigns the request to a BO_Ticket, runs
    ''' VehicleRemovalCancellation, then copies the ticket's VehicleRemovalCancellationResponseInfo
    ''' into a fresh reply. The request must be assigned before the call so the ticket object holds
    ''' it when the work runs.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Vehicle Removal Cancellation action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkCancellation(ByVal objRequest As vehicleRemovalCancellationRequestInfo) As vehicleRemovalCancellationResponseInfo
        Dim objResponseInfo As New vehicleRemovalCancellationResponseInfo
        ' Unlike changeState, Try wraps the Using block, so failures while creating or disposing
        ' BO_Ticket are caught as well. The object is disposed as the exception leaves Using,
        ' before the Catch runs.
        Try
            Using objTicket As New BO_Ticket
                With objTicket
                    .VehicleRemovalCancellationRequestInfo = objRequest
                    .VehicleRemovalCancellation()
                    objResponseInfo.ErrorCode = .VehicleRemovalCancellationResponseInfo.ErrorCode
                    objResponseInfo.ErrorMessage = .VehicleRemovalCancellationResponseInfo.ErrorMessage
                End With
            End Using
        Catch ex As Exception
            ' ErrorMessage joins the exception message and the stack trace with no separator
            ' between them.
            objResponseInfo.ErrorCode = CStr(Err.Number)
            objResponseInfo.ErrorMessage = ex.Message & ex.StackTrace
        End Try
        Return objResponseInfo
    End Function

End Class

''' <summary>
''' Input message for MarkCancellation; XmlSerializer maps each element by the name given in its
''' attribute.
''' </summary>
<XmlRoot("vehicleRemovalCancellationRequestInfo")> _
Public Class vehicleRemovalCancellationRequestInfo

    Private _intTicketID As Integer
    Private _intAttendantId As Integer
    Private _dtEventDateTime As DateTime
    Private _ntxtNotes As String
    Private _intReasonID As Integer
    ''' <summary>
    ''' Nullable, so leaving the element out keeps the value Nothing rather than 0.
    ''' </summary>
    Private _dcRecalculateCharge As Nullable(Of Decimal)
    Private _intStageId As Integer
    Private _nvLocaleID As String

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    ''' <summary>
    ''' The element is intAttendantId with a lower-case d, while the stage element below is
    ''' intStageID. Element names are case-sensitive, so clients must match each one exactly.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElement("ntxtNotes")> _
    Public Property ntxtNotes() As String
        Get
            Return _ntxtNotes
        End Get
        Set(ByVal Value As String)
            _ntxtNotes = Value
        End Set
    End Property
    ''' <summary>
    ''' The XML element is named dblRecalculateCharge, not dcRecalculateCharge. Clients must use
    ''' that element name, and its content must parse as a decimal.
    ''' </summary>
    <XmlElement("dblRecalculateCharge")> _
    Public Property dcRecalculateCharge() As Nullable(Of Decimal)
        Get
            Return _dcRecalculateCharge
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            _dcRecalculateCharge = Value
        End Set
    End Property

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
End Class

''' <summary>
''' Reply for MarkCancellation. It holds either the ticket object's own codes or, after an
''' exception, Err.Number and the combined message and stack trace.
''' </summary>
<XmlRoot("vehicleRemovalCancellationResponseInfo")> _
Public Class vehicleRemovalCancellationResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property
End Class
