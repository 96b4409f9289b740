Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.pcnservices.example/", Description:="This web service contains the functions for Mark in Representation operation.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class MarkInRepresentation
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The request is attached to a BO_Ticket, MarkInRepresentation runs without arguments, and its
    ''' ErrorCode and ErrorMessage are copied into a new response. Exceptions inside Try become
    ''' those fields, while exceptions raised while creating the ticket object surface as SOAP
    ''' faults.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to mark in representation for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function MarkInRepresentation(objRequest As MarkInRepresentationRequestInfo) As MarkInRepresentationResponseInfo
        Dim Result As New MarkInRepresentationResponseInfo
        Dim objTicket As New torriZa.BO.BO_Ticket

        Dim tempRepresentation As torriZa.BO.BO_Ticket
        ' tempRepresentation aliases objTicket, so the response read through objTicket on the next
        ' lines is the one this call produced.
        tempRepresentation = objTicket
        tempRepresentation.MarkInRepresentationRequestInfo = objRequest

        Try
            tempRepresentation.MarkInRepresentation()

            Result.ErrorCode = objTicket.MarkInRepresentationResponseInfo.ErrorCode
            Result.ErrorMessage = objTicket.MarkInRepresentationResponseInfo.ErrorMessage
        Catch errException As Exception
            ' Err is filled from the caught exception, and its numeric Number is converted to text
            ' for ErrorCode.
            Result.ErrorCode = Err.Number
            Result.ErrorMessage = errException.Message
        End Try

        tempRepresentation = Nothing
        objTicket = Nothing

        Return Result

    End Function
End Class
<XmlRoot("MarkInRepresentationRequestInfo")> _
Public Class MarkInRepresentationRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' The field holds text although the intStageID property is an Integer. Setting 5 stores "5"
    ''' and reading converts it back to 5. Before any set, the field is Nothing, which converts to
    ''' 0.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The element name intAttendantId differs in case from the field. XML names are
    ''' case-sensitive, so callers must send intAttendantId exactly as written here.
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
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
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
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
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

End Class
<XmlRoot("MarkInRepresentationResponseInfo")> _
Public Class MarkInRepresentationResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    ''' <summary>
    ''' This constructor leaves ErrorCode and ErrorMessage as Nothing. XmlSerializer omits those
    ''' elements until the web method assigns values.
    ''' </summary>
    Public Sub New()

    End Sub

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
