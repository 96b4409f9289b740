' Exposes a SOAP web method that marks a ticket as warrant issued or bailiff instruction ready,
' via BO.BO_Ticket. The request object is set on the business object and WarrantIssuedBailiffInstr
' is called. The resulting error code and message are then copied into a new response. If the call
' throws, the exception's number and message are returned instead, so the client always gets a
' response. The request adds a bailiff ID to the usual ticket, stage, attendant, reason, time and
' notes fields.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Web.Script.Services

<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebService(Namespace:="http://www.torriza.example/", Description:="This web service contains the functions for Mark Warrant Issued/Bailiff Instruction Ready.")> _
Public Class WarrantIssuedBailiffInstr
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="objRequest">{"strNotes":"One note on WarrantIssuedBailiffInstr","nvWitnessName":"TestNVWitness","intStageID":"50","dtEventDateTime":"2013-02-06T18:19:24.53","intAttendantId":"1","nvWitnessAddress":"TestNVWitnessAddress","bitPresenceReq":true,"intTicketID":"3976","intReasonID":"100","bitStatementReq":true}</param>
    ''' <returns>{"ErrorMessage":"","ErrorCode":"0"}</returns>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Mark Warrant Issued/Bailiff Instruction Ready Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> Public Function WarrantIssuedBailiffInstr(ByVal objRequest As WarrantIssuedBailiffInstrRequestInfo) As WarrantIssuedBailiffInstrResponseInfo
        ' Filled either from the business object's result or from the caught exception, then
        ' returned.
        Dim objWarrantIssuedBailiffInstrResponseInfo As New WarrantIssuedBailiffInstrResponseInfo()
        Dim objBO_Ticket As New BO.BO_Ticket()
        With objBO_Ticket
            ' Must come before the call below, which reads this property instead of taking
            ' parameters.
            .WarrantIssuedBailiffInstrRequestInfo = objRequest
            Try
                .WarrantIssuedBailiffInstr()
                ' Copies just the two error fields from the business object's own response object.
                objWarrantIssuedBailiffInstrResponseInfo.ErrorCode = objBO_Ticket.WarrantIssuedBailiffInstrResponseInfo.ErrorCode
                objWarrantIssuedBailiffInstrResponseInfo.ErrorMessage = objBO_Ticket.WarrantIssuedBailiffInstrResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is set from the caught exception and converted to text for the String
                ' ErrorCode.
                objWarrantIssuedBailiffInstrResponseInfo.ErrorCode = Err.Number
                objWarrantIssuedBailiffInstrResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Ticket = Nothing
        Return objWarrantIssuedBailiffInstrResponseInfo
    End Function


End Class

''' <summary>
''' Uses the same intAttendantId spelling as the witness request. Integer elements missing from the
''' XML deserialize as 0.
''' </summary>
<XmlRootAttribute("WarrantIssuedBailiffInstrRequestInfo")> _
Public Class WarrantIssuedBailiffInstrRequestInfo

#Region " private members "

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    ''' <summary>
    ''' Bailiff ID for the instruction. It defaults to 0 when the client omits the element.
    ''' </summary>
    Private _intBailiffID As Integer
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

    <XmlElement("intBailiffID")> _
    Public Property intBailiffID() As Integer
        Get
            Return _intBailiffID
        End Get
        Set(ByVal value As Integer)
            _intBailiffID = value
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
''' There is no constructor, so the fields are Nothing until the web method assigns them on its
''' success or failure path.
''' </summary>
<XmlRootAttribute("WarrantIssuedBailiffInstrResponseInfo")> _
Public Class WarrantIssuedBailiffInstrResponseInfo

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
