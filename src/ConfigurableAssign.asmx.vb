Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' Exposes one SOAP operation that hands a ConfigurableAssignRequestInfo to the business-layer
''' BO_Ticket object and reports the outcome as a ConfigurableAssignResponseInfo. The request object
''' is attached to a new BO_Ticket, and its ConfigurableAssign method is run. The error code and
''' message it leaves on its own response object are then copied into a fresh response. An exception
''' from that call or from the copy becomes an error code and message in the reply rather than
''' escaping the method. The two Info classes are XML-serializable carriers whose element names fix
''' the wire format.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the functions to Configurable Assign.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ConfigurableAssign
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Each call builds its own BO_Ticket, so no business object is shared between requests. The
    ''' request is attached before the Try, so only the business call and the copying of its results
    ''' are covered by the handler.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Configurable Assign. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function ConfigurableAssign(ByVal objRequest As ConfigurableAssignRequestInfo) As ConfigurableAssignResponseInfo
        ' Only ErrorCode and ErrorMessage are copied across, one by one, so the caller gets a
        ' separate object from the one BO_Ticket holds.
        Dim objConfigurableAssignResponseInfo As New ConfigurableAssignResponseInfo
        Dim objBO_Ticket As New torriZa.BO.BO_Ticket
        With objBO_Ticket
            .ConfigurableAssignRequestInfo = objRequest
            Try
                ' The result is read from objBO_Ticket.ConfigurableAssignResponseInfo once this
                ' call returns. If that property is Nothing, the read on the next line throws
                ' NullReferenceException and the Catch reports it.
                .ConfigurableAssign()
                objConfigurableAssignResponseInfo.ErrorCode = objBO_Ticket.ConfigurableAssignResponseInfo.ErrorCode
                objConfigurableAssignResponseInfo.ErrorMessage = objBO_Ticket.ConfigurableAssignResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Inside a Catch block Visual Basic fills Err from the caught exception, so
                ' Err.Number carries a code derived from it rather than one from the business
                ' layer. ErrorMessage gets the exception's own text.
                objConfigurableAssignResponseInfo.ErrorCode = CStr(Err.Number)
                objConfigurableAssignResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ' Clearing the local reference drops only this method's handle; the response already holds
        ' its own ErrorCode and ErrorMessage values, so nothing returned depends on objBO_Ticket.
        objBO_Ticket = Nothing
        Return objConfigurableAssignResponseInfo
    End Function

End Class

#Region "RequestInfo for Configurable Assign"
''' <summary>
''' Request body for ConfigurableAssign. Each XmlElement name equals its property name, so renaming
''' a property leaves the wire format unchanged, but changing an XmlElement name changes it.
''' </summary>
<XmlRoot("ConfigurableAssignRequestInfo")>
Public Class ConfigurableAssignRequestInfo

    ''' <summary>
    ''' _intAttendantID backs the element named intAttendantId. XML names are case-sensitive, so
    ''' callers must use that casing here even though the permit request expects intAttendantID.
    ''' </summary>
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' Although declared String, _intStageID only receives CStr of an Integer through intStageID,
    ''' and the getter converts it back with CInt. For example, setting 42 stores "42" and reads
    ''' back 42.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _nvStatus As String
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _intNextStageID As Integer
    Private _bitSaveStageID As Boolean
    Private _bitPayment As Boolean
    Private _intOperationId As Integer
    Private _nvMessageID As String
    Private _nvLocaleID As String
    Private _nvOperation As String
    Private _nvUpdateIDColumn As String
    Private _intUpdateIDColumnValue As Integer
    Private _bitResetCurrentAssignment As Boolean
    ''' <summary>
    ''' UpdateEventXML carries XML as text. It is serialized as an ordinary string element, so its
    ''' markup is escaped in the SOAP body rather than embedded as child nodes.
    ''' </summary>
    Private _UpdateEventXML As String
    Private _nvDesc As String
    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return CInt(_intStageID)
        End Get
        Set(ByVal Value As Integer)
            _intStageID = CStr(Value)
        End Set
    End Property
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    <XmlElement("nvStatus")>
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property
    <XmlElement("intEventTypeID")>
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property
    <XmlElement("intEventDescID")>
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property
    <XmlElement("intNextStageID")>
    Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal Value As Integer)
            _intNextStageID = Value
        End Set
    End Property
    <XmlElement("bitSaveStageID")>
    Public Property bitSaveStageID() As Boolean
        Get
            Return _bitSaveStageID
        End Get
        Set(ByVal Value As Boolean)
            _bitSaveStageID = Value
        End Set
    End Property
    <XmlElement("bitPayment")>
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
        End Set
    End Property
    <XmlElement("intOperationId")>
    Public Property intOperationId() As Integer
        Get
            Return _intOperationId
        End Get
        Set(ByVal Value As Integer)
            _intOperationId = Value
        End Set
    End Property
    <XmlElement("nvMessageID")>
    Public Property nvMessageID() As String
        Get
            Return _nvMessageID
        End Get
        Set(ByVal Value As String)
            _nvMessageID = Value
        End Set
    End Property
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
    <XmlElement("nvOperation")>
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal Value As String)
            _nvOperation = Value
        End Set
    End Property
    <XmlElement("nvUpdateIDColumn")>
    Public Property nvUpdateIDColumn() As String
        Get
            Return _nvUpdateIDColumn
        End Get
        Set(ByVal Value As String)
            _nvUpdateIDColumn = Value
        End Set
    End Property
    <XmlElement("intUpdateIDColumnValue")>
    Public Property intUpdateIDColumnValue() As Integer
        Get
            Return _intUpdateIDColumnValue
        End Get
        Set(ByVal value As Integer)
            _intUpdateIDColumnValue = value
        End Set
    End Property
    <XmlElement("bitResetCurrentAssignment")>
    Public Property bitResetCurrentAssignment() As Boolean
        Get
            Return _bitResetCurrentAssignment
        End Get
        Set(value As Boolean)
            _bitResetCurrentAssignment = value
        End Set
    End Property
    <XmlElement("UpdateEventXML")>
    Public Property UpdateEventXML() As String
        Get
            Return _UpdateEventXML
        End Get
        Set(value As String)
            _UpdateEventXML = value
        End Set
    End Property

    <XmlElement("nvDesc")>
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(value As String)
            _nvDesc = value
        End Set
    End Property


End Class
#End Region '--- Request Info to Configurable Assign.

#Region "ResponseInfo for Configurable Assign"
''' <summary>
''' Outcome of ConfigurableAssign. Both fields start as Nothing, so a value left unset is returned
''' as Nothing rather than an empty string, and the serializer omits a null string element.
''' </summary>
<XmlRoot("ConfigurableAssignResponseInfo")>
Public Class ConfigurableAssignResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
#End Region '--- Response Info when Configurable Assign.
