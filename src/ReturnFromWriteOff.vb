' Exposes one SOAP operation that returns a ticket from write-off (bad debt). It binds the
' deserialized request to a ticket business object, runs that object's ReturnFromWriteOff
' operation, and copies the object's error code and message into the response. The call order is
' fixed: bind the request, call the operation, then read the result. Exceptions from the operation
' or from reading its result become an error code and message instead of a fault.
Imports System.Web
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

''' <summary>
''' This web service contains the functions to Return From Bad Debt.
''' </summary>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the functions to Return From Bad Debt.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ReturnFromWriteOff
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Return From WriteOff operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Function ReturnFromWriteOff(ByVal objRequest As ReturnFromWriteOffRequestInfo) As ReturnFromWriteOffResponseInfo
        Dim objResponseInfo As New ReturnFromWriteOffResponseInfo
        Dim objTicket As New torriZa.BO.BO_Ticket
        Dim objException As Exception

        ' The binding happens before the Try, so an exception here reaches the caller as a SOAP
        ' fault rather than as an error code.
        With objTicket
            'Bind data to BO
            .ReturnFromWriteOffRequestInfo = objRequest
            ' The result is read only after the call. A Nothing result object raises an exception
            ' that the Catch turns into an error message.
            Try
                'Execute Bo action
                .ReturnFromWriteOff()
                'Check for errors
                objResponseInfo.ErrorCode = objTicket.ReturnFromWriteOffResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objTicket.ReturnFromWriteOffResponseInfo.ErrorMessage
            Catch objException
                ' Err.Number is set from the caught exception and is stored as text in the String
                ' ErrorCode.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = objException.Message
            End Try
        End With
        ' The response already holds the copied strings, so dropping the business object reference
        ' leaves it intact.
        objTicket = Nothing
        Return objResponseInfo
    End Function
End Class

<XmlRoot("ReturnFromWriteOffRequestInfo")> _
Public Class ReturnFromWriteOffRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' The value is stored as a String while the property is an Integer. Setting 3 stores "3", and
    ''' reading parses it back to 3. An unset field is Nothing, which the getter converts to 0.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As Date
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _intUserAssignedTo As Integer
    ''' <summary>
    ''' The amounts travel as text and are not parsed here, so their format is whatever the client
    ''' sent.
    ''' </summary>
    Private _monAmountOwned As String
    Private _monAmountPaid As String
    Private _dtNextStageDate As Date
    Private _bitNextstateExpiry As Boolean

    ''' <summary>
    ''' The element name ends in a lower-case d, unlike the field, and clients must match that
    ''' casing exactly.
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
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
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
    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intUserAssignedTo = Value
        End Set
    End Property
    <XmlElement("monAmountOwned")> _
    Public Property monAmountOwned() As String
        Get
            Return _monAmountOwned
        End Get
        Set(ByVal Value As String)
            _monAmountOwned = Value
        End Set
    End Property

    <XmlElement("monAmountPaid")> _
    Public Property monAmountPaid() As String
        Get
            Return _monAmountPaid
        End Get
        Set(ByVal Value As String)
            _monAmountPaid = Value
        End Set
    End Property
    <XmlElement("dtNextStageDate")> _
    Public Property dtNextStageDate() As Date
        Get
            Return _dtNextStageDate
        End Get
        Set(ByVal Value As Date)
            _dtNextStageDate = Value
        End Set
    End Property
    <XmlElement("bitNextstateExpiry")> _
    Public Property bitNextstateExpiry() As Boolean
        Get
            Return _bitNextstateExpiry
        End Get
        Set(ByVal Value As Boolean)
            _bitNextstateExpiry = Value
        End Set
    End Property
End Class

''' <summary>
''' The serialized root element is named ReturnFromWriteResponseInfo, not the class name, and
''' clients reading the response must match that name.
''' </summary>
<XmlRoot("ReturnFromWriteResponseInfo")> _
Public Class ReturnFromWriteOffResponseInfo
    ''' <summary>
    ''' These fields default to Nothing. If nothing assigns them, XmlSerializer omits the ErrorCode
    ''' and ErrorMessage elements from the response.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(ByVal value As String)
            Me._ErrorCode = value
        End Set
    End Property

    <XmlElementAttribute("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set(ByVal value As String)
            Me._ErrorMessage = value
        End Set
    End Property
End Class
