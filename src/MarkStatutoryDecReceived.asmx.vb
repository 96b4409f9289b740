' Exposes one SOAP web method that records a statutory declaration as received. It passes the
' request to BO_Ticket, calls its MarkStatutoryDecReceived method and returns that object's error
' code and message. Exceptions from the call are caught and reported through the same two fields
' rather than as a SOAP fault. The request class carries the ticket, stage, reason, assignment and
' amount details as serializable properties, and the response class starts both fields as Nothing.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.WebService
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' WebService for the Web Service MarkStatutoryDecReceived.asmx
''' Contains the functions to Mark Statutory Declaration Received.
''' </summary>
''' <remarks></remarks>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Mark Statutory Declaration Received.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkStatutoryDecReceived
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Statutory Declaration Received operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function cw(ByVal objRequest As MarkStatutoryDecReceivedRequestInfo) As MarkStatutoryDecReceivedResponseInfo

        Dim objResponse As New MarkStatutoryDecReceivedResponseInfo
        Dim objMarkStatutoryDecReceivedTicket As New BO_Ticket
        With objMarkStatutoryDecReceivedTicket

            ' Must be attached before MarkStatutoryDecReceived runs. Because it sits outside the
            ' Try, a failure here is not converted into an error response.
            .MarkStatutoryDecReceivedRequestInfo = objRequest

            Try
                .MarkStatutoryDecReceived()

                ' If the business object leaves its response as Nothing, this read throws and the
                ' Catch reports the exception instead.
                objResponse.ErrorCode = objMarkStatutoryDecReceivedTicket.MarkStatutoryDecReceivedResponseInfo.ErrorCode
                objResponse.ErrorMessage = objMarkStatutoryDecReceivedTicket.MarkStatutoryDecReceivedResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Err.Number for the caught exception, converted to text for the string field.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' Clears the local variable only; BO_Ticket is not disposed here.
        objMarkStatutoryDecReceivedTicket = Nothing

        Return objResponse
    End Function


End Class

<XmlRoot("MarkStatutoryDecReceivedRequestInfo")> _
Public Class MarkStatutoryDecReceivedRequestInfo

    Private _intAttendantID As Integer
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    Private _intTicketID As Integer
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
    ''' Stored as text behind an Integer property: setting 7 stores "7" and reading converts it
    ''' back, so an unset field reads as 0.
    ''' </summary>
    Private _intStageID As String
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    Private _dtEventDateTime As Date
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    Private _intReasonID As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False when the element is absent, so a request that omits it is treated the same
    ''' as one sending false.
    ''' </summary>
    Private _bitOutOfTime As Boolean
    <XmlElement("bitOutOfTime")> _
    Public Property bitOutOfTime() As Boolean
        Get
            Return _bitOutOfTime
        End Get
        Set(ByVal Value As Boolean)
            _bitOutOfTime = Value
        End Set
    End Property

    ''' <summary>
    ''' 0 when absent; this class does not check it.
    ''' </summary>
    Private _intUserAssignedTo As Integer
    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intUserAssignedTo = Value
        End Set
    End Property

    ''' <summary>
    ''' Amounts travel as strings and are not parsed or validated here, so any text, including an
    ''' empty string, reaches the business call.
    ''' </summary>
    Private _monAmountOwned As String
    <XmlElement("monAmountOwned")> _
    Public Property monAmountOwned() As String
        Get
            Return _monAmountOwned
        End Get
        Set(ByVal Value As String)
            _monAmountOwned = Value
        End Set
    End Property

    ''' <summary>
    ''' Same string handling as monAmountOwned.
    ''' </summary>
    Private _monAmountPaid As String
    <XmlElement("monAmountPaid")>
    Public Property monAmountPaid() As String
        Get
            Return _monAmountPaid
        End Get
        Set(value As String)
            _monAmountPaid = value
        End Set
    End Property
End Class

''' <summary>
''' No constructor, so unset fields stay Nothing and are omitted from the serialized XML.
''' </summary>
<XmlRoot("MarkStatutoryDecReceivedResponseInfo")> _
Public Class MarkStatutoryDecReceivedResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    Private _ErrorMessage As String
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
