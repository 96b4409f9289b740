Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.pcnservices.example/", Description:="This web service contains the function to refund payment for selected ticket.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class RefundPayment
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' A new BO_Ticket receives the request, runs RefundPayment, and its two error fields are
    ''' copied into the returned response. An exception inside Try is reported through those same
    ''' fields.
    ''' </summary>
    <WebMethod(Description:="RefundPayment Web service method to Refund Payment for selected ticket , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function RefundPayment(ByVal objRequest As RefundPaymentRequestInfo) As RefundPaymentResponseInfo
        Dim Result As New RefundPaymentResponseInfo
        ' The ticket object is created outside the Try block, so a constructor failure propagates
        ' as a SOAP fault rather than filling Result.
        Dim objTicket As New torriZa.BO.BO_Ticket

        Dim tempRefundPayment As torriZa.BO.BO_Ticket
        ' tempRefundPayment and objTicket name the same instance, so the response read from
        ' objTicket reflects the call made through tempRefundPayment.
        tempRefundPayment = objTicket
        tempRefundPayment.RefundPaymentRequestInfo = objRequest

        Try
            tempRefundPayment.RefundPayment()
            Result.ErrorCode = objTicket.RefundPaymentResponseInfo.ErrorCode
            Result.ErrorMessage = objTicket.RefundPaymentResponseInfo.ErrorMessage
        Catch errException As Exception
            ' Err.Number comes from the exception just caught and is converted to text to fit the
            ' String ErrorCode.
            Result.ErrorCode = Err.Number
            Result.ErrorMessage = errException.Message
        End Try

        tempRefundPayment = Nothing
        objTicket = Nothing

        Return Result
    End Function
End Class
<XmlRoot("RefundPaymentResponseInfo")> _
Public Class RefundPaymentResponseInfo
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

    ''' <summary>
    ''' Starting both values as empty strings makes XmlSerializer write both elements even when they
    ''' are never reassigned.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
''' <summary>
''' Any element a caller omits keeps its default: 0 for the integers, 0.0 for monAmount, False for
''' boolIsRefundToSuspense, DateTime.MinValue for dtEventDateTime and Nothing for the strings.
''' </summary>
<XmlRoot("RefundPaymentRequestInfo")> _
Public Class RefundPaymentRequestInfo
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _intReasonId As Integer
    Private _dtEventDateTime As DateTime
    Private _intStageId As Integer
    Private _monAmount As Double
    Private _boolIsRefundToSuspense As Boolean
    Private _nvPaymentReference As String
    Private _nvLocaleID As String

    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property

    ''' <summary>
    ''' An omitted boolIsRefundToSuspense deserializes as False, with no way to tell it apart from
    ''' an explicit false.
    ''' </summary>
    <XmlElement("boolIsRefundToSuspense")> _
    Public Property boolIsRefundToSuspense() As Boolean
        Get
            Return _boolIsRefundToSuspense
        End Get
        Set(ByVal Value As Boolean)
            _boolIsRefundToSuspense = Value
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
    ''' The amount is carried as a Double and serialized as xs:double, so it arrives as a binary
    ''' floating-point value rather than a Decimal.
    ''' </summary>
    <XmlElement("monAmount")> _
    Public Property monAmount() As Double
        Get
            Return _monAmount
        End Get
        Set(ByVal Value As Double)
            _monAmount = Value
        End Set
    End Property

    <XmlElement("intStageId")> _
    Public Property intStageId() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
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
    <XmlElement("intReasonId")> _
    Public Property intReasonId() As Integer
        Get
            Return _intReasonId
        End Get
        Set(ByVal Value As Integer)
            _intReasonId = Value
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

    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' The XML element is nv_PaymentReference, with an underscore, while the property has none.
    ''' Callers must send the element name.
    ''' </summary>
    <XmlElement("nv_PaymentReference")> _
    Public Property nvPaymentReference() As String
        Get
            Return _nvPaymentReference
        End Get
        Set(ByVal Value As String)
            _nvPaymentReference = Value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer requires this public parameterless constructor to create the request before
    ''' filling it.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
