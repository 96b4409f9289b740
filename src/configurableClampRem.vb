' Defines the XML request and response shapes of the ConfigurableClampRem exchange; both classes
' only hold data and add no behavior beyond getting and setting properties. The request gathers
' ticket, attendant, stage, event, reason, locale and operation values plus three free-form string
' values. The response reports the outcome as an ErrorCode and ErrorMessage pair. XmlSerializer
' reads and writes both classes through the element names given in each XmlElementAttribute.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Each private field sits right above the property that exposes it. The attendant element is
''' spelled intAttendantId with a lower-case d, and XML element names are case-sensitive, so a
''' client sending intAttendantID leaves this property at 0.
''' </summary>
<System.Xml.Serialization.XmlRoot("ConfigurableClampRemRequestInfo")>
Public Class ConfigurableClampRemRequestInfo

    ''' <summary>
    ''' nvPoundValue, nvTextFieldValue and nvEnforcementVehicleValue are plain strings; nothing here
    ''' parses or checks them, and each stays Nothing when absent.
    ''' </summary>
    Private _nvPoundValue As String
    Public Sub New()
        ' MyBase.New() calls Object's constructor, which the compiler would insert anyway; the
        ' public parameterless constructor is what XmlSerializer needs to create the object.
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Pound Value
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("nvPoundValue")>
    Public Property nvPoundValue() As String
        Get
            Return Me._nvPoundValue
        End Get
        Set(ByVal value As String)
            Me._nvPoundValue = value
        End Set
    End Property
    Private _nvTextFieldValue As String
    ''' <summary>
    ''' Text Field Value
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("nvTextFieldValue")>
    Public Property nvTextFieldValue() As String
        Get
            Return Me._nvTextFieldValue
        End Get
        Set(ByVal value As String)
            Me._nvTextFieldValue = value
        End Set
    End Property
    Private _nvEnforcementVehicleValue As String
    ''' <summary>
    ''' Enforcement Vehicle Value
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("nvEnforcementVehicleValue")>
    Public Property nvEnforcementVehicleValue() As String
        Get
            Return Me._nvEnforcementVehicleValue
        End Get
        Set(ByVal value As String)
            Me._nvEnforcementVehicleValue = value
        End Set
    End Property
    Private _intAttendantID As Integer

    <System.Xml.Serialization.XmlElementAttribute("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set
            Me._intAttendantID = value
        End Set
    End Property

    ''' <summary>
    ''' Integer IDs such as intTicketID read 0 when their element is missing, so a sent 0 cannot be
    ''' told apart from an omitted value.
    ''' </summary>
    Private _intTicketID As Integer

    <System.Xml.Serialization.XmlElementAttribute("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set
            Me._intTicketID = value
        End Set
    End Property

    Private _intUserAssignedTo As Integer

    <System.Xml.Serialization.XmlElementAttribute("intUserAssignedTo")>
    Public Property intUserAssignedTo() As Integer
        Get
            Return Me._intUserAssignedTo
        End Get
        Set
            Me._intUserAssignedTo = value
        End Set
    End Property

    Private _intStageID As String

    <System.Xml.Serialization.XmlElementAttribute("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set
            Me._intStageID = value
        End Set
    End Property

    ''' <summary>
    ''' dtEventDateTime is a value type, so a missing element leaves Date.MinValue rather than
    ''' Nothing.
    ''' </summary>
    Private _dtEventDateTime As Date

    <System.Xml.Serialization.XmlElementAttribute("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return Me._dtEventDateTime
        End Get
        Set
            Me._dtEventDateTime = value
        End Set
    End Property

    Private _strNotes As String

    <System.Xml.Serialization.XmlElementAttribute("strNotes")>
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set
            Me._strNotes = value
        End Set
    End Property

    Private _intReasonID As Integer

    <System.Xml.Serialization.XmlElementAttribute("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set
            Me._intReasonID = value
        End Set
    End Property

    Private _nvStatus As String

    <System.Xml.Serialization.XmlElementAttribute("nvStatus")>
    Public Property nvStatus() As String
        Get
            Return Me._nvStatus
        End Get
        Set
            Me._nvStatus = value
        End Set
    End Property

    Private _nvDesc As String

    <System.Xml.Serialization.XmlElementAttribute("nvDesc")>
    Public Property nvDesc() As String
        Get
            Return Me._nvDesc
        End Get
        Set
            Me._nvDesc = value
        End Set
    End Property

    Private _intEventTypeID As Integer

    <System.Xml.Serialization.XmlElementAttribute("intEventTypeID")>
    Public Property intEventTypeID() As Integer
        Get
            Return Me._intEventTypeID
        End Get
        Set
            Me._intEventTypeID = value
        End Set
    End Property

    Private _intEventDescID As Integer

    <System.Xml.Serialization.XmlElementAttribute("intEventDescID")>
    Public Property intEventDescID() As Integer
        Get
            Return Me._intEventDescID
        End Get
        Set
            Me._intEventDescID = value
        End Set
    End Property

    ''' <summary>
    ''' intNextStageID and intNextClampRemStage are two separate Integers; this class sets no
    ''' relation between them or with intStageID.
    ''' </summary>
    Private _intNextStageID As Integer

    <System.Xml.Serialization.XmlElementAttribute("intNextStageID")>
    Public Property intNextStageID() As Integer
        Get
            Return Me._intNextStageID
        End Get
        Set
            Me._intNextStageID = value
        End Set
    End Property

    ''' <summary>
    ''' bitSaveStageID and bitPayment default to False when their elements are absent, so a client
    ''' that omits them sends False for both.
    ''' </summary>
    Private _bitSaveStageID As Boolean

    <System.Xml.Serialization.XmlElementAttribute("bitSaveStageID")>
    Public Property bitSaveStageID() As Boolean
        Get
            Return Me._bitSaveStageID
        End Get
        Set
            Me._bitSaveStageID = value
        End Set
    End Property

    Private _bitPayment As Boolean

    <System.Xml.Serialization.XmlElementAttribute("bitPayment")>
    Public Property bitPayment() As Boolean
        Get
            Return Me._bitPayment
        End Get
        Set
            Me._bitPayment = value
        End Set
    End Property

    Private _intOperationId As Integer

    <System.Xml.Serialization.XmlElementAttribute("intOperationId")>
    Public Property intOperationId() As Integer
        Get
            Return Me._intOperationId
        End Get
        Set
            Me._intOperationId = value
        End Set
    End Property

    Private _nvLocaleID As String

    <System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set
            Me._nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' nvOperation is free text; no set of allowed values is enforced here.
    ''' </summary>
    Private _nvOperation As String

    <System.Xml.Serialization.XmlElementAttribute("nvOperation")>
    Public Property nvOperation() As String
        Get
            Return Me._nvOperation
        End Get
        Set
            Me._nvOperation = value
        End Set
    End Property

    Private _intNextClampRemStage As Integer

    <System.Xml.Serialization.XmlElementAttribute("intNextClampRemStage")>
    Public Property intNextClampRemStage() As Integer
        Get
            Return Me._intNextClampRemStage
        End Get
        Set
            Me._intNextClampRemStage = value
        End Set
    End Property
End Class


''' <summary>
''' Unlike the scratch card and restart state replies, this class's constructor leaves ErrorCode and
''' ErrorMessage Nothing, so XmlSerializer omits either element until a value is assigned.
''' </summary>
<System.Xml.Serialization.XmlRoot("ConfigurableClampRemResponseInfo")>
Public Class ConfigurableClampRemResponseInfo

    Private _ErrorCode As String

    Private _ErrorMessage As String

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set
            Me._ErrorCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            Me._ErrorMessage = value
        End Set
    End Property
End Class
