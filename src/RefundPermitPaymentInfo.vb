Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' Request data for a permit payment refund. Each of its 18 fields has a property whose XML element
''' carries the property's own name.
''' </summary>
<XmlRoot("RefundPermitPaymentRequestInfo")> Public Class RefundPermitPaymentRequestInfo
    Private _intPermitID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _intReasonId As Integer
    ''' <summary>
    ''' Date is not nullable, so an omitted dtEventDateTime arrives as the default Date value.
    ''' </summary>
    Private _dtEventDateTime As Date
    Private _intStageId As Integer
    ''' <summary>
    ''' monAmount and RefundAmount are separate Double values, while nvDisplayAmount carries an
    ''' amount as text; nothing in this class keeps the three consistent.
    ''' </summary>
    Private _monAmount As Double
    Private _nvDisplayAmount As String
    ''' <summary>
    ''' The Boolean flags default to False when their elements are omitted.
    ''' </summary>
    Private _bitMarkPermitClosed As Boolean
    ''' <summary>
    ''' The operation name is kept as sent; unlike AddCourtFile, the refund web method does not
    ''' overwrite it.
    ''' </summary>
    Private _nvOperation As String
    Private _RefundAmount As Double
    Private _boolIsSaveStage As Boolean
    Private _pstrStatus As String
    Private _pstrDescCol As String
    Private _pintEventDescID As Integer
    Private _pintEventTypeID As Integer
    Private _IsBitPayment As Boolean
    ''' <summary>
    ''' The locale id arrives as text and is Nothing when omitted.
    ''' </summary>
    Private _nvLocaleID As String


    <XmlElement("intPermitID")>
    Public Property intPermitID() As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal value As Integer)
            _intPermitID = value
        End Set
    End Property

    <XmlElement("monAmount")>
    Public Property monAmount() As Double
        Get
            Return _monAmount
        End Get
        Set(ByVal value As Double)
            _monAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as an XML double, so the value is binary floating point; a refund such as 0.1 is
    ''' not held exactly.
    ''' </summary>
    <XmlElement("RefundAmount")>
    Public Property RefundAmount() As Double
        Get
            Return _RefundAmount
        End Get
        Set(ByVal value As Double)
            _RefundAmount = value
        End Set
    End Property
    <XmlElement("intStageId")>
    Public Property intStageId() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property

    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("intReasonId")>
    Public Property intReasonId() As Integer
        Get
            Return _intReasonId
        End Get
        Set(ByVal value As Integer)
            _intReasonId = value
        End Set
    End Property

    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
    <XmlElement("nvOperation")>
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal value As String)
            _nvOperation = value
        End Set
    End Property
    <XmlElement("nvDisplayAmount")>
    Public Property nvDisplayAmount() As String
        Get
            Return _nvDisplayAmount
        End Get
        Set(ByVal value As String)
            _nvDisplayAmount = value
        End Set
    End Property
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property


    <XmlElement("bitMarkPermitClosed")>
    Public Property bitMarkPermitClosed() As Boolean
        Get
            Return _bitMarkPermitClosed
        End Get
        Set(ByVal value As Boolean)
            _bitMarkPermitClosed = value
        End Set
    End Property

    <XmlElement("boolIsSaveStage")>
    Public Property boolIsSaveStage() As Boolean
        Get
            Return _boolIsSaveStage
        End Get
        Set(ByVal value As Boolean)
            _boolIsSaveStage = value
        End Set
    End Property
    <XmlElement("pstrStatus")>
    Public Property pstrStatus() As String
        Get
            Return _pstrStatus
        End Get
        Set(ByVal value As String)
            _pstrStatus = value
        End Set
    End Property

    <XmlElement("pstrDescCol")>
    Public Property pstrDescCol() As String
        Get
            Return _pstrDescCol
        End Get
        Set(ByVal value As String)
            _pstrDescCol = value
        End Set
    End Property
    <XmlElement("pintEventDescID")>
    Public Property pintEventDescID() As Integer
        Get
            Return _pintEventDescID
        End Get
        Set(ByVal value As Integer)
            _pintEventDescID = value
        End Set
    End Property

    <XmlElement("pintEventTypeID")>
    Public Property pintEventTypeID() As Integer
        Get
            Return _pintEventTypeID
        End Get
        Set(ByVal value As Integer)
            _pintEventTypeID = value
        End Set
    End Property

    <XmlElement("IsBitPayment")>
    Public Property IsBitPayment() As Boolean
        Get
            Return _IsBitPayment
        End Get
        Set(ByVal value As Boolean)
            _IsBitPayment = value
        End Set
    End Property
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

End Class

''' <summary>
''' Has no constructor, so both fields stay Nothing until the refund web method assigns them from
''' BO_Permit's response or from the caught exception.
''' </summary>
<XmlRoot("RefundPermitPaymentResponseInfo")> Public Class RefundPermitPaymentResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
