Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the operations for the State Engine Machine.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class StateMachineEngine
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Assigns the request to a BO_Ticket first, so the ticket object holds it when
    ''' changeTicketState runs. The ticket's stateMachineResponseInfo is then copied field by field
    ''' into a fresh reply.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to the state change of a ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function changeState(ByVal objRequest As stateMachineEngineRequestInfo) As stateMachineEngineResponseInfo
        Dim objResponseInfo As New stateMachineEngineResponseInfo
        ' Try sits inside Using, so a failure in the BO_Ticket constructor or in its Dispose is
        ' not caught here. Such a failure reaches the web service framework as a fault instead of
        ' as ErrorCode and ErrorMessage.
        Using objTicket As New BO_Ticket
            With objTicket
                .stateMachineRequestInfo = objRequest
                Try
                    .changeTicketState()
                    objResponseInfo.ErrorCode = objTicket.stateMachineResponseInfo.ErrorCode
                    objResponseInfo.ErrorMessage = objTicket.stateMachineResponseInfo.ErrorMessage
                Catch ex As Exception
                    objResponseInfo.ErrorCode = CStr(Err.Number)
                    objResponseInfo.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        Return objResponseInfo
    End Function

End Class

''' <summary>
''' Input message for changeState; XmlSerializer matches elements by the names in the attributes,
''' not by property names.
''' </summary>
<XmlRoot("stateMachineEngineRequestInfo")> _
Public Class stateMachineEngineRequestInfo

    Private _nvOperation As String
    Private _intTicketID As Integer
    Private _intStageId As Integer
    ''' <summary>
    ''' Nullable, so a request can leave the date out and it stays Nothing. dtEventDateTime, by
    ''' contrast, falls back to DateTime.MinValue when its element is missing.
    ''' </summary>
    Private _dtNextStageDate As Nullable(Of DateTime)
    ''' <summary>
    ''' The three Decimal amounts default to 0 when their elements are missing, so a missing amount
    ''' cannot be told apart from an explicit zero.
    ''' </summary>
    Private _monAdditionalCharge As Decimal
    Private _monAdditionalChargeTicket As Decimal
    Private _monBalanceOutstanding As Decimal
    Private _dtEventDateTime As DateTime

    <XmlElement("nvOperation")> _
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal Value As String)
            _nvOperation = Value
        End Set
    End Property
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
    ''' The element is intStageID with a capital D, while the field is _intStageId; clients must use
    ''' the element name exactly.
    ''' </summary>
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property
    <XmlElement("dtNextStageDate")> _
    Public Property dtNextStageDate() As Nullable(Of DateTime)
        Get
            Return _dtNextStageDate
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            _dtNextStageDate = Value
        End Set
    End Property
    <XmlElement("monAdditionalCharge")> _
    Public Property monAdditionalCharge() As Decimal
        Get
            Return _monAdditionalCharge
        End Get
        Set(ByVal Value As Decimal)
            _monAdditionalCharge = Value
        End Set
    End Property
    <XmlElement("monAdditionalChargeTicket")> _
    Public Property monAdditionalChargeTicket() As Decimal
        Get
            Return _monAdditionalChargeTicket
        End Get
        Set(ByVal Value As Decimal)
            _monAdditionalChargeTicket = Value
        End Set
    End Property
    <XmlElement("monBalanceOutstanding")> _
    Public Property monBalanceOutstanding() As Decimal
        Get
            Return _monBalanceOutstanding
        End Get
        Set(ByVal Value As Decimal)
            _monBalanceOutstanding = Value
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
End Class

''' <summary>
''' Reply for changeState. When no exception occurs, both values are copied unchanged from the
''' ticket object's own response.
''' </summary>
<XmlRoot("stateMachineEngineResponseInfo")> _
Public Class stateMachineEngineResponseInfo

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
