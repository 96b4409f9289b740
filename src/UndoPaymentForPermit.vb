' Exposes one SOAP web method that reverses a payment recorded against a permit. It hands the
' whole request object to BO_Payment and copies back the error code and message. The request class
' is an XML-serialized set of identifiers, notes, amounts and flags that the business object
' reads, and the response class carries only an error code and message. Exceptions from the
' business call become those two fields instead of a SOAP fault, so callers must read ErrorCode
' and ErrorMessage to learn the outcome.
Imports System.Xml
Imports System.Xml.Serialization
Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.Entities.Business
Imports System.ComponentModel

''' <summary>
''' Summary of UndoPaymentForPermit
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.services.example/", Description:="This web service contains the function to Undo Payment to selected Payment for  Permit.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class UndoPaymentForPermit
    Inherits System.Web.Services.WebService

    Public Sub New()

    End Sub

    <WebMethod(Description:="Web service used to Undo Payment  for the Permit selected , that Receives RequestInfo class object who contains required information to add notes,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function UndoPaymentForPermit(ByVal objRequest As UndoPaymentForPermitRequestInfo) As UndoPaymentForPermitResponseInfo
        Dim objResponseInfo As New UndoPaymentForPermitResponseInfo()
        Dim ObjBOPayment As New torriZa.BO.BO_Payment()

        With ObjBOPayment
            ' The business object reads its input from this property, so it must be set before
            ' UndoPaymentForPermit is called. That call takes no arguments and leaves its result
            ' in UndoPaymentForPermitResponseInfo.
            .UndoPaymentForPermitRequestInfo = objRequest
            Try
                .UndoPaymentForPermit()
                ' Only the two status fields are copied into the fresh response, so the caller
                ' never receives the business object's own instance.
                objResponseInfo.ErrorCode = ObjBOPayment.UndoPaymentForPermitResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = ObjBOPayment.UndoPaymentForPermitResponseInfo.ErrorMessage
            Catch ex As Exception
                'If an exception has been thrown while calling the method instead of just bombing out with a webservice error we return the exception details in the response structure
                objResponseInfo.ErrorCode = Err.Number
                ' ErrorCode on the previous line comes from Err.Number, which VB fills from the
                ' caught exception and maps common types to classic VB numbers (a
                ' NullReferenceException gives 91, stored as "91"). The message is taken without
                ' the stack trace.
                objResponseInfo.ErrorMessage = ex.Message
                'We are not throwing an error otherwise calling application will bomb
            End Try
        End With
        Return objResponseInfo
    End Function

End Class

''' <summary>
''' Both fields start as empty strings rather than Nothing, so XmlSerializer writes both elements
''' even when no value was assigned. The root name UndoPaymentResponseInfo differs from the class
''' name.
''' </summary>
<XmlRoot("UndoPaymentResponseInfo")> _
Public Class UndoPaymentForPermitResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property


    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' When the caller leaves an element out, numeric fields default to 0, dtEventDateTime to
''' DateTime.MinValue and bitSaveStage to False. An omitted element therefore can't be told apart
''' from one sent with that default value.
''' </summary>
<XmlRoot("UndoPaymentRequestInfo")> _
Public Class UndoPaymentForPermitRequestInfo

    ''' <summary>
    ''' Despite its name, this field backs intPermitID, and the wire element is "intPermitID".
    ''' </summary>
    Private _intObjectID As Int32
    <XmlElement("intPermitID")> _
    Public Property intPermitID() As Int32
        Get
            Return _intObjectID
        End Get
        Set(ByVal value As Int32)
            _intObjectID = value
        End Set
    End Property

    Private _intPaymentID As Int32
    <XmlElement("intPaymentID")> _
    Public Property intPaymentID() As Int32
        Get
            Return _intPaymentID
        End Get
        Set(ByVal value As Int32)
            _intPaymentID = value
        End Set
    End Property

    Private _intAttendantID As Int32
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Int32
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Int32)
            _intAttendantID = value
        End Set
    End Property

    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    Private _intStageID As Int32
    <XmlElement("intStageID")> _
    Public Property intStageID() As Int32
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Int32)
            _intStageID = value
        End Set
    End Property

    Private _intReasonID As Int32
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Int32
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Int32)
            _intReasonID = value
        End Set
    End Property

    Private _strStatus As String
    <XmlElement("strStatus")> _
    Public Property strStatus() As String
        Get
            Return _strStatus
        End Get
        Set(ByVal value As String)
            _strStatus = value
        End Set
    End Property

    Private _strDescCol As String
    <XmlElement("strDescCol")> _
    Public Property strDescCol() As String
        Get
            Return _strDescCol
        End Get
        Set(ByVal value As String)
            _strDescCol = value
        End Set
    End Property

    Private _intEventDescID As Int32
    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Int32
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Int32)
            _intEventDescID = value
        End Set
    End Property

    Private _intEventTypeID As Int32
    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Int32
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Int32)
            _intEventTypeID = value
        End Set
    End Property

    Private _intOperationID As Int32
    <XmlElement("intOperationID")> _
    Public Property intOperationID() As Int32
        Get
            Return _intOperationID
        End Get
        Set(ByVal value As Int32)
            _intOperationID = value
        End Set
    End Property

    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    Private _balanceOutstanding As Decimal
    <XmlElement("balanceOutstanding")> _
    Public Property balanceOutstanding() As Decimal
        Get
            Return _balanceOutstanding
        End Get
        Set(ByVal value As Decimal)
            _balanceOutstanding = value
        End Set
    End Property

    Private _PaymentBalance As Decimal
    <XmlElement("PaymentBalance")> _
    Public Property PaymentBalance() As Decimal
        Get
            Return _PaymentBalance
        End Get
        Set(ByVal value As Decimal)
            _PaymentBalance = value
        End Set
    End Property

    Private _intExitFromReapp As Int32
    <XmlElement("intExitFromReapp")> _
    Public Property intExitFromReapp() As Int32
        Get
            Return _intExitFromReapp
        End Get
        Set(ByVal value As Int32)
            _intExitFromReapp = value
        End Set
    End Property

    Private _bitSaveStage As Boolean
    <XmlElement("bitSaveStage")> _
    Public Property bitSaveStage() As Boolean
        Get
            Return _bitSaveStage
        End Get
        Set(ByVal value As Boolean)
            _bitSaveStage = value
        End Set
    End Property

End Class
