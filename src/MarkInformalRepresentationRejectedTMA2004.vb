' Exposes a SOAP web method that marks an informal representation on a ticket as rejected under
' the TMA 2004 workflow. Unlike the other ticket services, it delegates to BO.BO_TicketTMA2004.
' The request is assigned to that object, the operation is run, and the business object's error
' code and message are copied into the response. Exceptions are caught and reported through the
' same two fields. The request class holds the ticket, stage, attendant, reason, event time and
' notes.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Web.Script.Services

<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebService(Namespace:="http://www.torriza.example/", Description:="This web service contains the functions for Mark Informal Representation Rejected operation.")> _
Public Class MarkInformalRepresentationRejectedTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Informal Representation Rejected TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> Public Function MarkInformalRepresentationRejectedTMA2004(ByVal objRequest As MarkInformalRepresentationRejectedTMA2004RequestInfo) As MarkInformalRepresentationRejectedTMA2004ResponseInfo
        Dim objMarkInformalRepresentationRejectedTMA2004ResponseInfo As New MarkInformalRepresentationRejectedTMA2004ResponseInfo()
        ' This service uses the TMA 2004 business class; its operation and result properties have
        ' names of their own.
        Dim objBO_Ticket As New BO.BO_TicketTMA2004()
        With objBO_Ticket
            ' Set before the operation call, which takes no arguments and reads this property.
            .MarkInformalRepresentationRejectedTMA2004RequestInfo = objRequest
            Try
                .MarkInformalRepresentationRejectedTMA2004()
                ' Only ErrorCode and ErrorMessage are copied across from the business object's
                ' result.
                objMarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorCode = objBO_Ticket.MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorCode
                objMarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorMessage = objBO_Ticket.MarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' On failure, the number the Visual Basic runtime put in Err is stored as text,
                ' along with the exception message.
                objMarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorCode = Err.Number
                objMarkInformalRepresentationRejectedTMA2004ResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Ticket = Nothing
        Return objMarkInformalRepresentationRejectedTMA2004ResponseInfo
    End Function


End Class

''' <summary>
''' Element names match the witness request, including the intAttendantId spelling. Fields left out
''' of the XML keep their defaults: 0 for numbers and Nothing for strings.
''' </summary>
<XmlRootAttribute("MarkInformalRepresentationRejectedTMA2004RequestInfo")> _
Public Class MarkInformalRepresentationRejectedTMA2004RequestInfo

#Region " private members "

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As Date
    Private _strNotes As String
    Private _intReasonID As Integer
#End Region

#Region " properties "
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    ''' <summary>
    ''' The Integer property is backed by a String field, so each set and get goes through a Visual
    ''' Basic conversion.
    ''' </summary>
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property


    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
#End Region

End Class
