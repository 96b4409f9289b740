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
''' This web service contains the functions for Appeal Postponement operation.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", _
Description:="This web service contains the functions for Appeal Postponement operation.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AppealPostponementRequestTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to Appeal Postponement Request for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    ''' <param name="objRequest">Receives RequestInfo class object who contains required information to perform the Appeal Postponement Request for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.</param>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Appeal Postponement Request for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function AppealPostponementRequestTMA2004(ByVal objRequest As AppealPostponementRequestTMA2004RequestInfo) As AppealPostponementRequestTMA2004ResponseInfo
        Dim objResponse As New AppealPostponementRequestTMA2004ResponseInfo
        Dim objTicket As BO_TicketTMA2004

        objTicket = New BO_TicketTMA2004
        With objTicket
            .AppealPostponementRequestTMA2004RequestInfo = objRequest
            Try
                .AppealPostponementRequestTMA2004()
                objResponse.ErrorCode = objTicket.AppealPostponementRequestTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.AppealPostponementRequestTMA2004ResponseInfo.ErrorMessage

            Catch ex As Exception
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try
        End With
        objTicket = Nothing
        Return objResponse
    End Function

End Class

<XmlRoot("AppealPostponementRequestTMA2004RequestInfo")> _
Public Class AppealPostponementRequestTMA2004RequestInfo

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer


    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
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

    <XmlElement("strNotes")> Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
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


End Class
<XmlRoot("AppealPostponementRequestTMA2004ResponseInfo")> _
Public Class AppealPostponementRequestTMA2004ResponseInfo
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
