Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' ASMX service class exposing one SOAP operation. The binding attribute declares WS-I Basic
''' Profile 1.1 conformance for the WSDL that ASP.NET generates.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Configurable Mark.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class ConfigurableMark
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Hands the whole request to a BO_Ticket business object and returns only its error code and
    ''' message. Every failure, including an exception thrown by the business layer, becomes a
    ''' normal response rather than a SOAP fault, so callers must check ErrorCode and ErrorMessage
    ''' to detect failure.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Configurable Mark. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
Public Function ConfigurableMark(ByVal objRequest As ConfigurableMarkRequestInfo) As ConfigurableMarkResponseInfo
        Dim objResponse As New ConfigurableMarkResponseInfo
        Dim objTicket As New torriZa.BO.BO_Ticket
        With objTicket

            ' The business method takes no arguments, so the request reaches it only through this
            ' property. The property must be set before ConfigurableMark is called.
            .ConfigurableMarkRequestInfo = objRequest

            Try
                .ConfigurableMark()
                ' The result is read back from the business object's own response info after the
                ' call, and only the two error fields are copied. If that response info is
                ' Nothing, the resulting NullReferenceException is handled by the Catch below like
                ' any other failure.
                objResponse.ErrorCode = objTicket.ConfigurableMarkResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.ConfigurableMarkResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Inside a Catch block the VB Err object reflects the caught exception. Its
                ' numeric Number is stored here and converted implicitly to text, because
                ' ErrorCode is a String.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objTicket = Nothing
        ' Assigning to the function name sets the return value. The same response object is
        ' returned whether the Try path or the Catch path ran.
        ConfigurableMark = objResponse
    End Function
End Class


''' <summary>
''' Request contract that XmlSerializer builds from the SOAP body. Each property maps to the element
''' named in its attribute, so renaming a property leaves the wire format unchanged, but changing an
''' element name breaks existing callers.
''' </summary>
<XmlRoot("ConfigurableMarkRequestInfo")> _
Public Class ConfigurableMarkRequestInfo
    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create the object before it fills
    ''' the properties.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' When an element is missing from the incoming XML, its field keeps its default: 0 for
    ''' Integer, False for Boolean, Nothing for String and DateTime.MinValue for dates. An omitted
    ''' value therefore looks the same here as an explicit zero or False.
    ''' </summary>
    Private _intAttendantID As Integer
    ''' <summary>
    ''' XML element names are case-sensitive, so callers must send intAttendantId with exactly this
    ''' spelling.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    Private _intTicketID As Integer
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    Private _intUserAssignedTo As Integer
    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intUserAssignedTo = value
        End Set
    End Property

    Private _intStageID As String
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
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
    ''' <summary>
    ''' Free text with no length or content check in this class. It is Nothing when the element is
    ''' absent.
    ''' </summary>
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

    Private _intReasonID As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    Private _nvStatus As String
    <XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property
    Private _nvDesc As String
    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
        End Set
    End Property
    Private _intEventTypeID As Integer
    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    Private _intEventDescID As Integer
    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property

    Private _intNextStageID As Integer
    <XmlElement("intNextStageID")> _
    Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal value As Integer)
            _intNextStageID = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean elements are read as xs:boolean, so the XML must carry true, false, 1 or 0. Any
    ''' other text makes deserialization fail before the web method body runs.
    ''' </summary>
    Private _bitSaveStageID As Boolean
    <XmlElement("bitSaveStageID")> _
    Public Property bitSaveStageID() As Boolean
        Get
            Return _bitSaveStageID
        End Get
        Set(ByVal value As Boolean)
            _bitSaveStageID = value
        End Set
    End Property

    Private _bitPayment As Boolean
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property
    Private _intOperationId As Integer
    <XmlElement("intOperationId")> _
    Public Property intOperationId() As Integer
        Get
            Return _intOperationId
        End Get
        Set(ByVal value As Integer)
            _intOperationId = value
        End Set
    End Property
    Private _nvMessageID As String
    <XmlElement("nvMessageID")> _
    Public Property nvMessageID() As String
        Get
            Return _nvMessageID
        End Get
        Set(ByVal value As String)
            _nvMessageID = value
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
    Private _nvOperation As String
    <XmlElement("nvOperation")> _
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal value As String)
            _nvOperation = value
        End Set
    End Property
    ''' <summary>
    ''' These column-name and field strings are passed through as received; this class does no
    ''' validation on them.
    ''' </summary>
    Private _nvUpdateDateColumn As String
    <XmlElement("nvUpdateDateColumn")> _
    Public Property nvUpdateDateColumn() As String
        Get
            Return _nvUpdateDateColumn
        End Get
        Set(ByVal value As String)
            _nvUpdateDateColumn = value
        End Set
    End Property

    ''' <summary>
    ''' Date is the VB alias for DateTime, so this value serializes the same way as dtEventDateTime.
    ''' </summary>
    Private _dtUpdateDateColumnValue As Date
    <XmlElement("dtUpdateDateColumnValue")> _
    Public Property dtUpdateDateColumnValue() As Date
        Get
            Return _dtUpdateDateColumnValue
        End Get
        Set(ByVal value As Date)
            _dtUpdateDateColumnValue = value
        End Set
    End Property

    Private _bitCalendarVisible As Boolean
    <XmlElement("bitCalendarVisible")> _
    Public Property bitCalendarVisible() As Boolean
        Get
            Return _bitCalendarVisible
        End Get
        Set(ByVal value As Boolean)
            _bitCalendarVisible = value
        End Set
    End Property
    Private _nvField1 As String
    <XmlElement("nvField1")> _
    Public Property nvField1() As String
        Get
            Return _nvField1
        End Get
        Set(ByVal value As String)
            _nvField1 = value
        End Set
    End Property
    Private _nvUpdateField1Column As String
    <XmlElement("nvUpdateField1Column")> _
     Public Property nvUpdateField1Column() As String
        Get
            Return _nvUpdateField1Column
        End Get
        Set(ByVal value As String)
            _nvUpdateField1Column = value
        End Set
    End Property
    Private _bitField1Visible As Boolean
    <XmlElement("bitField1Visible")> _
      Public Property bitField1Visible() As Boolean
        Get
            Return _bitField1Visible
        End Get
        Set(ByVal value As Boolean)
            _bitField1Visible = value
        End Set
    End Property
End Class

''' <summary>
''' Response contract returned to the client. The constructor leaves both fields as Nothing, and
''' XmlSerializer omits an element whose String value is Nothing, so a field left unset by the
''' business layer is absent from the reply rather than empty.
''' </summary>
<XmlRoot("ConfigurableMarkResponseInfo")> _
Public Class ConfigurableMarkResponseInfo
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stored as text so that it can hold the numeric Err.Number from the service's Catch block as
    ''' well as codes from the business layer.
    ''' </summary>
    Private _ErrorCode As String
    <XmlElementAttribute("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElementAttribute("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
