' Defines the XML-serializable input for adding a document to a ticket. It carries ticket,
' attendant, stage and reason identifiers, an event time, the attachment with its description and
' original file name, event, source-type, operation and status fields, a payment flag, and further
' stage values. Each property is a direct pass-through to its field with no validation.
' XmlSerializer fills only the elements present, so anything omitted stays at 0, False,
' DateTime.MinValue or Nothing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml.Serialization

<XmlRoot("addDocumentRequestInfo")> _
Public Class addDocumentRequestInfo

    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intStageID As Integer
    ''' <summary>
    ''' This value is written and read as xs:dateTime text, and it is DateTime.MinValue when absent.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    Private _intReasonID As Integer
    ''' <summary>
    ''' The attachment is held as a String rather than a byte array. It travels as the text content
    ''' of the binAttachment element, so any binary data must arrive in a text form.
    ''' </summary>
    Private _binAttachment As String
    Private _ntxtTextDesc As String
    ''' <summary>
    ''' The original file name is stored separately from the attachment, and nothing here checks
    ''' that one accompanies the other.
    ''' </summary>
    Private _nvOriginalFileName As String
    Private _nvLocaleID As String
    ''' <summary>
    ''' intEventDescID and intpEventDescID are separate fields with their own elements, so a caller
    ''' can set either, both or neither.
    ''' </summary>
    Private _intEventDescID As Integer
    ''' <summary>
    ''' intSourceType and nvSourceTypeDesc are independent, and setting one does not update the
    ''' other.
    ''' </summary>
    Private _intSourceType As Integer
    ''' <summary>
    ''' bitPayment is read as xs:boolean, so the element accepts true, false, 1 or 0. When it is
    ''' absent, the value is False.
    ''' </summary>
    Private _bitPayment As Boolean
    Private _strDescCol As String
    Private _intpEventDescID As Integer
    Private _intEventTypeID As Integer
    Private _intOperationID As Integer
    ''' <summary>
    ''' The status is free text; no set of allowed values is enforced here.
    ''' </summary>
    Private _strStatus As String
    ''' <summary>
    ''' The field is declared as _intNextStageId. The property below refers to it with different
    ''' casing, which Visual Basic treats as the same name.
    ''' </summary>
    Private _intNextStageId As Integer
    Private _nvSourceTypeDesc As String
    Private _int_ClampRemStage As Integer
    ''' <summary>
    ''' An absent int_ClampRemStage element leaves 0.
    ''' </summary>
    <XmlElement("int_ClampRemStage")> _
    Public Property int_ClampRemStage() As Integer
        Get
            Return Me._int_ClampRemStage
        End Get
        Set(ByVal Value As Integer)
            Me._int_ClampRemStage = Value
        End Set
    End Property

    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return Me._intEventDescID
        End Get
        Set(ByVal Value As Integer)
            Me._intEventDescID = Value
        End Set
    End Property

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set(ByVal Value As Integer)
            Me._intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set(ByVal Value As Integer)
            Me._intAttendantID = Value
        End Set
    End Property

    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set(ByVal Value As Integer)
            Me._intStageID = Value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return Me._dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            Me._dtEventDateTime = Value
        End Set
    End Property

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set(ByVal Value As Integer)
            Me._intReasonID = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored and returned unchanged. Nothing here checks its size or that it is
    ''' present at all.
    ''' </summary>
    <XmlElement("binAttachment")> _
    Public Property binAttachment() As String
        Get
            Return Me._binAttachment
        End Get
        Set(ByVal Value As String)
            Me._binAttachment = Value
        End Set
    End Property
    <XmlElement("ntxtTextDesc")> _
    Public Property ntxtTextDesc() As String
        Get
            Return Me._ntxtTextDesc
        End Get
        Set(ByVal Value As String)
            Me._ntxtTextDesc = Value
        End Set
    End Property
    <XmlElement("nvOriginalFileName")> _
    Public Property nvOriginalFileName() As String
        Get
            Return Me._nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            Me._nvOriginalFileName = Value
        End Set
    End Property
    <XmlElement("strStatus")> _
    Public Property strStatus() As String
        Get
            Return Me._strStatus
        End Get
        Set(ByVal Value As String)
            Me._strStatus = Value
        End Set
    End Property

    <XmlElement("strDescCol")> _
    Public Property strDescCol() As String
        Get
            Return Me._strDescCol
        End Get
        Set(ByVal Value As String)
            Me._strDescCol = Value
        End Set
    End Property
    ''' <summary>
    ''' Because Boolean has no empty state, a missing element and an explicit false cannot be told
    ''' apart once the request is read.
    ''' </summary>
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return Me._bitPayment
        End Get
        Set(ByVal Value As Boolean)
            Me._bitPayment = Value
        End Set
    End Property
    <XmlElement("intSourceType")> _
    Public Property intSourceType() As Integer
        Get
            Return Me._intSourceType
        End Get
        Set(ByVal Value As Integer)
            Me._intSourceType = Value
        End Set
    End Property
    <XmlElement("intpEventDescID")> _
    Public Property intpEventDescID() As Integer
        Get
            Return Me._intpEventDescID
        End Get
        Set(ByVal Value As Integer)
            Me._intpEventDescID = Value
        End Set
    End Property
    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return Me._intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            Me._intEventTypeID = Value
        End Set
    End Property
    <XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return Me._intOperationID
        End Get
        Set(ByVal Value As Integer)
            Me._intOperationID = Value
        End Set
    End Property
    <XmlElement("nvSourceTypeDesc")> _
    Public Property nvSourceTypeDesc() As String
        Get
            Return Me._nvSourceTypeDesc
        End Get
        Set(ByVal Value As String)
            Me._nvSourceTypeDesc = Value
        End Set
    End Property
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set(ByVal Value As String)
            Me._nvLocaleID = Value
        End Set
    End Property


    ''' <summary>
    ''' The element is intNextStageID. intStageID and int_ClampRemStage are separate values, and
    ''' this one is not derived from them.
    ''' </summary>
    <XmlElement("intNextStageID")> _
    Public Property intNextStageID() As Integer
        Get
            Return Me._intNextStageId
        End Get
        Set(ByVal Value As Integer)
            Me._intNextStageId = Value
        End Set
    End Property


End Class
