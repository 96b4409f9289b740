Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Web.Script.Services
Imports System.Xml.Serialization
Imports torriZa.BO
Imports torriZa.DS

''' <summary>
''' This web service contains the functions to perform the Add Payment Receipt Generation action.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the Add Payment Receipt Generation action.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AddPaymentReceipt
    Inherits System.Web.Services.WebService
   
    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to perform the Add Payment Receipt action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    ''' <param name="objRequest">Receives RequestInfo class object which contains required information to perform the AddPayment Receipt action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage. </param>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Add Payment Receipt action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function addPaymentReceipt(ByVal objRequest As AddPaymentReceiptRequestInfo) As AddPaymentReceiptResponseInfo

        ' Built before the business call so the method can return it on every path. Its class has
        ' no constructor, so ErrorCode and ErrorMessage stay Nothing unless one of the branches
        ' below sets them.
        Dim objResponse As New AddPaymentReceiptResponseInfo
        ' A new business object is created for each request, so no payment state is carried from
        ' one web call to the next.
        Dim objPayment As New BO_Payment
        With objPayment
            ' The deserialized request is handed over before AddReceiptDocument runs. That call
            ' takes no arguments, so this property is the only route shown for the request to
            ' reach it.
            .AddPaymentReceiptRequestInfo = objRequest
            ' Only the business call and the copy of its result are guarded. Any exception from
            ' them ends in the Catch branch, so the caller gets a response object rather than a
            ' SOAP fault.
            Try
                .AddReceiptDocument()
                ' Only the two error fields are copied into the object that is returned. That
                ' object is separate from the response BO_Payment holds.
                objResponse.ErrorCode = .AddPaymentReceiptResponseInfo.ErrorCode
                objResponse.ErrorMessage = .AddPaymentReceiptResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is read from the Visual Basic Err object, which is set when a Catch
                ' handles an exception. The Integer is converted to text because ErrorCode is a
                ' String, and any values copied above are overwritten.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With
        objPayment = Nothing
        Return objResponse
    End Function

End Class
''' <summary>
''' XmlRoot fixes the root element name, and each property below maps to the element named in its
''' XmlElement attribute. Value-type members absent from the XML keep their defaults: 0 for Integer
''' and Decimal, False for Boolean. Absent strings stay Nothing, so the business layer cannot tell
''' an omitted number from an explicit zero.
''' </summary>
<XmlRoot("AddPaymentReceiptRequestInfo")> _
Public Class AddPaymentReceiptRequestInfo

    Private _intObjectID As Integer
    <XmlElement("intObjectID")> _
    Public Property intObjectID() As Integer
        Get
            Return _intObjectID
        End Get
        Set(ByVal Value As Integer)
            _intObjectID = Value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    Private _intOrganizationId As Integer
    <XmlElement("intOrganizationId")> _
    Public Property intOrganizationId() As Integer
        Get
            Return _intOrganizationId
        End Get
        Set(ByVal Value As Integer)
            _intOrganizationId = Value
        End Set
    End Property
    Private _intSourceType As Integer
    <XmlElement("intSourceType")> _
    Public Property intSourceType() As Integer
        Get
            Return _intSourceType
        End Get
        Set(ByVal Value As Integer)
            _intSourceType = Value
        End Set
    End Property


    ''' <summary>
    ''' Carried as a String rather than a byte array, so the XML serializer does no binary decoding.
    ''' The content is passed on as the text that arrived.
    ''' </summary>
    Private _binAttachment As String
    <XmlElement("binAttachment")> _
    Public Property binAttachment() As String
        Get
            Return _binAttachment
        End Get
        Set(ByVal Value As String)
            _binAttachment = Value
        End Set
    End Property
    Private _nvOriginalFileName As String
    <XmlElement("nvOriginalFileName")> _
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            _nvOriginalFileName = Value
        End Set
    End Property
    ''' <summary>
    ''' Decimal keeps amounts exact in base ten. For example, 0.1 plus 0.2 gives exactly 0.3, which
    ''' a Double would not.
    ''' </summary>
    Private _monPaidAmount As Decimal
    <XmlElement("monPaidAmount")> _
    Public Property monPaidAmount() As Decimal
        Get
            Return _monPaidAmount
        End Get
        Set(ByVal Value As Decimal)
            _monPaidAmount = Value
        End Set
    End Property
    ''' <summary>
    ''' An omitted element leaves this False.
    ''' </summary>
    Private _boolIsSaveStage As Boolean
    <XmlElement("boolIsSaveStage")> _
    Public Property boolIsSaveStage() As Boolean
        Get
            Return _boolIsSaveStage
        End Get
        Set(ByVal Value As Boolean)
            _boolIsSaveStage = Value
        End Set
    End Property
    Private _pstrDescCol As String
    <XmlElement("pstrDescCol")> _
    Public Property pstrDescCol() As String
        Get
            Return _pstrDescCol
        End Get
        Set(ByVal Value As String)
            _pstrDescCol = Value
        End Set
    End Property
    Private _pstrStatus As String
    <XmlElement("pstrStatus")> _
    Public Property pstrStatus() As String
        Get
            Return _pstrStatus
        End Get
        Set(ByVal Value As String)
            _pstrStatus = Value
        End Set
    End Property
    Private _pintEventDescID As Integer
    <XmlElement("pintEventDescID")> _
    Public Property pintEventDescID() As Integer
        Get
            Return _pintEventDescID
        End Get
        Set(ByVal Value As Integer)
            _pintEventDescID = Value
        End Set
    End Property
    Private _pintEventTypeID As Integer
    <XmlElement("pintEventTypeID ")> _
    Public Property pintEventTypeID() As Integer
        Get
            Return _pintEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _pintEventTypeID = Value
        End Set
    End Property
    Private _pintNextClampRemovalStage As Integer
    <XmlElement("pintNextClampRemovalStage")> _
    Public Property pintNextClampRemovalStage() As Integer
        Get
            Return _pintNextClampRemovalStage
        End Get
        Set(ByVal Value As Integer)
            _pintNextClampRemovalStage = Value
        End Set
    End Property

    Private _intOperationID As Integer
    <XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal Value As Integer)
            _intOperationID = Value
        End Set
    End Property

    Private _intStageID As Integer
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    Private _intNextStageID As Integer
    <XmlElement("intNextStageID")> _
    Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal Value As Integer)
            _intNextStageID = Value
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

    ''' <summary>
    ''' The XML element and the backing field spell the name nvLocaleID, while the property is
    ''' nvLocaleId. XML names are case-sensitive, so senders must use nvLocaleID.
    ''' </summary>
    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleId() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
End Class

''' <summary>
''' Carries only an error code and message. Success or failure is read from these two values as the
''' web method sets them.
''' </summary>
<XmlRoot("AddPaymentReceiptResponseInfo")> _
Public Class AddPaymentReceiptResponseInfo
    ''' <summary>
    ''' ErrorCode is a String, although the Catch branch assigns an Integer from Err.Number, which
    ''' is stored in its text form.
    ''' </summary>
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
