#Region " Imports "

Imports System.Xml.Serialization
Imports System.Web.Script.Serialization

#End Region

''' <summary>
''' Input for returning scratch card books. Each property maps to an element of the same name, and a
''' missing element leaves 0, False or Nothing.
''' </summary>
<XmlRoot("ReturnScratchCardBooksRequestInfo")> Public Class ReturnScratchCardBooksRequestInfo


    Private _intAttendantID As Integer
    Private _intScratchCardSaleID As Integer
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _nvStatus As String
    Private _nvDesc As String
    ''' <summary>
    ''' Event type, event description and reason arrive only as integer IDs; a value of 0 means the
    ''' element was not sent.
    ''' </summary>
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _intStageId As Integer
    ''' <summary>
    ''' monRefundAmount is a Double, so it is read from and written to XML as an xs:double.
    ''' </summary>
    Private _monRefundAmount As Double
    ''' <summary>
    ''' The number of books returned is a separate integer from nvCollectBooksID. Nothing here
    ''' parses that string or checks it against the count.
    ''' </summary>
    Private _intNoOfBooksReturned As Integer
    Private _nvCollectBooksID As String
    ''' <summary>
    ''' bitPayment is False when its element is missing.
    ''' </summary>
    Private _bitPayment As Boolean

    <XmlElement("intAttendantID")> Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <XmlElement("bitPayment")> Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property
    <XmlElement("intScratchCardSaleID")> Public Property intScratchCardSaleID() As Integer
        Get
            Return _intScratchCardSaleID
        End Get
        Set(ByVal value As Integer)
            _intScratchCardSaleID = value
        End Set
    End Property
    <XmlElement("strNotes")> Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
    <XmlElement("intReasonID")> Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
    <XmlElement("nvStatus")> Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property
    <XmlElement("nvDesc")> Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
        End Set
    End Property
    <XmlElement("intEventTypeID")> Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property
    <XmlElement("intEventDescID")> Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property

    <XmlElement("monRefundAmount")> Public Property monRefundAmount() As Double
        Get
            Return _monRefundAmount
        End Get
        Set(ByVal value As Double)
            _monRefundAmount = value
        End Set
    End Property

    ''' <summary>
    ''' The element name is intStageId, with a lower-case d. XML matching is case-sensitive, so an
    ''' element named intStageID would not bind and the value would stay 0.
    ''' </summary>
    <XmlElement("intStageId")> Public Property intStageId() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property

    <XmlElement("intNoOfBooksReturned")> Public Property intNoOfBooksReturned() As Integer
        Get
            Return _intNoOfBooksReturned
        End Get
        Set(ByVal value As Integer)
            _intNoOfBooksReturned = value
        End Set
    End Property

    <XmlElement("nvCollectBooksID")> Public Property nvCollectBooksID() As String
        Get
            Return _nvCollectBooksID
        End Get
        Set(ByVal value As String)
            _nvCollectBooksID = value
        End Set
    End Property


End Class
