' Exposes a SOAP web method that records a witness against a ticket by delegating to BO.BO_Ticket.
' The caller's request is set on the business object, AddWitness is called, and the error code and
' message the business object produces are copied into a new response. An exception from that call
' is caught and reported through the same two fields, so the client always receives a response
' object. The request class lists the witness details, flags and event data; the response class
' carries only the outcome.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Web.Script.Services

<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebService(Namespace:="http://www.torriza.example/", Description:="This web service contains the functions to add Witness.")> _
Public Class AddWitness
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="objRequest">{"intTicketID":3976,"intStageID":"50","bitPresenceReq":false,"bitStatementReq":false,"nvWitnessName":"TestNVWitness","nvWitnessAddress":"TestNVWitnessAddress","dtEventDateTime":"2013-02-06T14:18:15.397","strNotes":"One note on add witness","intAttendantID":"1","intReasonID":"99"}</param>
    ''' <returns>{"ErrorMessage":"","ErrorCode":"0"}</returns>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for add Witness Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function AddWitness(ByVal objRequest As AddWitnessRequestInfo) As AddWitnessResponseInfo
        ' Shared by both paths below, so the caller gets this object whether AddWitness succeeds
        ' or throws.
        Dim objAddWitnessResponseInfo As New AddWitnessResponseInfo()
        Dim objBO_Ticket As New BO.BO_Ticket()
        With objBO_Ticket
            ' Must come before AddWitness, which reads its input from this property.
            .AddWitnessRequestInfo = objRequest
            Try
                .AddWitness()
                ' Values are copied one by one from the business object's own response object, not
                ' by handing over that object itself.
                objAddWitnessResponseInfo.ErrorCode = objBO_Ticket.AddWitnessResponseInfo.ErrorCode
                objAddWitnessResponseInfo.ErrorMessage = objBO_Ticket.AddWitnessResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number comes from the caught exception and is stored as text in the String
                ' ErrorCode, alongside the exception message.
                objAddWitnessResponseInfo.ErrorCode = Err.Number
                objAddWitnessResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Ticket = Nothing
        Return objAddWitnessResponseInfo
    End Function


End Class

''' <summary>
''' The attendant element is spelled intAttendantId here, while AddVideo uses intAttendantID. XML
''' element names are case sensitive, so each service expects its own spelling.
''' </summary>
<XmlRootAttribute("AddWitnessRequestInfo")> _
Public Class AddWitnessRequestInfo

#Region " private members "

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' The stage value is kept in a String field behind an Integer property, so Visual Basic
    ''' converts it to text on set and back to Integer on get.
    ''' </summary>
    Private _intStageID As String
    Private _nvWitnessName As String
    Private _nvWitnessAddress As String
    ''' <summary>
    ''' Both request flags default to False when the client leaves them out.
    ''' </summary>
    Private _bitStatementReq As Boolean
    Private _bitPresenceReq As Boolean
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
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <XmlElement("nvWitnessName")> _
    Public Property nvWitnessName() As String
        Get
            Return _nvWitnessName
        End Get
        Set(ByVal value As String)
            _nvWitnessName = value
        End Set
    End Property
    <XmlElement("nvWitnessAddress")> _
    Public Property nvWitnessAddress() As String
        Get
            Return _nvWitnessAddress
        End Get
        Set(ByVal value As String)
            _nvWitnessAddress = value
        End Set
    End Property

    <XmlElement("bitStatementReq")> _
    Public Property bitStatementReq() As Boolean
        Get
            Return _bitStatementReq
        End Get
        Set(ByVal value As Boolean)
            _bitStatementReq = value
        End Set
    End Property
    <XmlElement("bitPresenceReq")> _
    Public Property bitPresenceReq() As Boolean
        Get
            Return _bitPresenceReq
        End Get
        Set(ByVal value As Boolean)
            _bitPresenceReq = value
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

''' <summary>
''' This class has no constructor, so both fields start as Nothing. The web method assigns them on
''' both its success and failure paths.
''' </summary>
<XmlRootAttribute("AddWitnessResponseInfo")> _
Public Class AddWitnessResponseInfo

#Region " private members "

    Private _ErrorCode As String
    Private _ErrorMessage As String
#End Region

#Region " properties "
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
#End Region
End Class
