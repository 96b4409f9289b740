' Exposes one SOAP web method that passes an undo-payment request for a ticket to BO_Payment, runs
' its UndoPayement operation and copies the error code and message into a fresh response. The
' request class lists the XML elements a client sends, such as the ticket and payment IDs, stage,
' reason, balances and event type. The response class carries the two result strings, both started
' as empty. Success or failure is reported only through those strings.
Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports torriZa.BO

<WebService(Namespace:="http://www.parking-services.example/", Description:="This web service contains the function to Undo Payment to selected Payment for  PCN.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class UndoPayment
    Inherits System.Web.Services.WebService

    ''' <summary>Receives RequestInfo class object who contains required information to 
    ''' add notes,In return  it will send ResponseInfo class object which will tell 
    ''' whether an operation is successfull ,if not it will return errorCode and errorMessage.</summary>
    <WebMethod(Description:="Web service used to Undo Payment  for the PCN selected , that Receives RequestInfo class object who contains required information to add notes,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Function UndoPayment(ByVal objRequest As UndoPaymentRequestInfo) As UndoPaymentResponseInfo
        Dim objResponse As New UndoPaymentResponseInfo
        Dim ObjBOPayment As New BO_Payment
        With ObjBOPayment
            ' The request is assigned before the Try, and the operation then runs with no
            ' arguments. The request property must therefore be set first.
            .UndoPaymentRequestInfo = objRequest
            Try
                .UndoPayement()
                ' The business object's response is read inside the Try. If that response is
                ' Nothing, the NullReferenceException is caught and reported like any other
                ' failure.
                objResponse.ErrorCode = ObjBOPayment.UndoPaymentResponseInfo.ErrorCode
                objResponse.ErrorMessage = ObjBOPayment.UndoPaymentResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number holds the Visual Basic error number for the caught exception and is
                ' stored as text, while the message comes from the exception itself.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ObjBOPayment = Nothing
        Return objResponse
    End Function

End Class

<XmlRoot("UndoPaymentResponseInfo")> _
Public Class UndoPaymentResponseInfo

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
    ''' Both strings start empty, so a response that is never filled still serializes with empty
    ''' ErrorCode and ErrorMessage elements rather than omitting them.
    ''' </summary>
    Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class

<XmlRoot("UndoPaymentRequestInfo")> _
Public Class UndoPaymentRequestInfo
    ''' <summary>
    ''' The ticket ID is held in a field named _intObjectID but exposed as intTicketID. The
    ''' XmlElement names on the properties, not the field names, set the wire format.
    ''' </summary>
    Private _intObjectID As Integer
    Private _intPaymentID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    ''' <summary>
    ''' Date is the Visual Basic name for DateTime, and an absent element leaves this field at
    ''' Date.MinValue.
    ''' </summary>
    Private _dtEventDateTime As Date
    Private _intStageID As Integer
    Private _intReasonID As Integer
    ''' <summary>
    ''' The two balances are Decimal, so amounts keep exact values. Both default to 0 when a client
    ''' leaves them out, which the serializer cannot tell apart from an explicit 0.
    ''' </summary>
    Private _balanceOutstanding As Decimal
    Private _PaymentBalance As Decimal
    Private _strStatus As String
    Private _strDescCol As String
    Private _intEventDescID As Integer
    Private _intEventTypeID As Integer
    Private _intOperationID As Integer
    Private _nvLocaleID As String
    Private _intExitFromReapp As Integer

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intObjectID
        End Get
        Set(ByVal Value As Integer)
            _intObjectID = Value
        End Set
    End Property

    <XmlElement("intPaymentID")> _
    Public Property intPaymentID() As Integer
        Get
            Return _intPaymentID
        End Get
        Set(ByVal Value As Integer)
            _intPaymentID = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the return-to-NTO request, this element is spelled intAttendantID with a capital D.
    ''' Clients must match each service's casing separately.
    ''' </summary>
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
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

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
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

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <XmlElement("strStatus")> _
    Public Property strStatus() As String
        Get
            Return _strStatus
        End Get
        Set(ByVal Value As String)
            _strStatus = Value
        End Set
    End Property

    <XmlElement("strDescCol")> _
    Public Property strDescCol() As String
        Get
            Return _strDescCol
        End Get
        Set(ByVal Value As String)
            _strDescCol = Value
        End Set
    End Property
    <XmlElement("intEventDescID")> _
        Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property
    <XmlElement("intEventTypeID")> _
        Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property
    <XmlElement("intOperationID")> _
        Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal Value As Integer)
            _intOperationID = Value
        End Set
    End Property
    ''' <summary>
    ''' The locale is a free string, and nothing in this class checks its format.
    ''' </summary>
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property

    <XmlElement("balanceOutstanding")> _
    Public Property balanceOutstanding() As Decimal
        Get
            Return _balanceOutstanding
        End Get
        Set(ByVal Value As Decimal)
            _balanceOutstanding = Value
        End Set
    End Property

    <XmlElement("PaymentBalance")> _
Public Property PaymentBalance() As Decimal
        Get
            Return _PaymentBalance
        End Get
        Set(ByVal Value As Decimal)
            _PaymentBalance = Value
        End Set
    End Property


    <XmlElement("intExitFromReapp")> _
    Public Property intExitFromReapp() As Integer
        Get
            Return _intExitFromReapp
        End Get
        Set(ByVal Value As Integer)
            _intExitFromReapp = Value
        End Set
    End Property
    ''' <summary>
    ''' The XML serializer needs this public parameterless constructor to create the request when it
    ''' reads a SOAP message. It sets nothing, so every member starts at its type default.
    ''' </summary>
    Sub New()
    End Sub


End Class
