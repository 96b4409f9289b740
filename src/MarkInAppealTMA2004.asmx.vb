' Exposes one SOAP web method that marks a ticket as in appeal. It hands the request to
' BO_TicketTMA2004, calls its MarkInAppealTMA2004 method and copies back that object's error code
' and message. Exceptions from the call are caught and returned through the same fields. The
' request class stores the stage id as text behind an Integer property, and the response class
' starts both fields as Nothing.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.WebService
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' WebService for the Web Service MarkInAppealTMA2004.asmx
''' Contains the functions for Mark In Appeal operation.
''' </summary>
''' <remarks></remarks>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions for Mark In Appeal TMA 2004 operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkInAppealTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark In Appeal TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function cv(ByVal objRequest As MarkInAppealTMA2004RequestInfo) As MarkInAppealTMA2004ResponseInfo

        Dim objResponse As New MarkInAppealTMA2004ResponseInfo
        Dim objMarkInAppealTMA2004Ticket As New BO_TicketTMA2004
        With objMarkInAppealTMA2004Ticket

            ' Set before the call that reads it. Because it is outside the Try, a failure here is
            ' not turned into an error response.
            .MarkInAppealTMA2004RequestInfo = objRequest

            Try
                .MarkInAppealTMA2004()

                ' If the business object's response is Nothing, this read throws, and the Catch
                ' below reports it.
                objResponse.ErrorCode = objMarkInAppealTMA2004Ticket.MarkInAppealTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objMarkInAppealTMA2004Ticket.MarkInAppealTMA2004ResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Err.Number for the caught exception, stored as text.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objMarkInAppealTMA2004Ticket = Nothing

        Return objResponse
    End Function


End Class

<XmlRoot("MarkInAppealTMA2004RequestInfo")> _
Public Class MarkInAppealTMA2004RequestInfo

    Private _intAttendantID As Integer
    ''' <summary>
    ''' The XML element name intAttendantId differs in case from the field name; clients must send
    ''' the element name.
    ''' </summary>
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
    ''' Backed by a String: the setter stores the integer's text, so 3 becomes "3", and the getter
    ''' converts it back. When never set, the field is Nothing, which converts to 0.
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

    ''' <summary>
    ''' Arrives as Date.MinValue if the element is absent.
    ''' </summary>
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
End Class

''' <summary>
''' No constructor, so unset fields stay Nothing and are left out of the serialized XML.
''' </summary>
<XmlRoot("MarkInAppealTMA2004ResponseInfo")> _
Public Class MarkInAppealTMA2004ResponseInfo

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
