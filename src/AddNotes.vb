Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System
Imports System.Xml.Serialization

''' <summary>
''' The namespace and description on this ASMX service class appear in the generated WSDL. The
''' binding attribute declares WS-I Basic Profile 1.1 conformance, which ASP.NET checks when it
''' builds the service description.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.pcnservices.example/", Description:="This web service contains the function to Add Notes  to selected PCN.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class AddNotes
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' The whole request is handed to the business object, and a new response is returned holding
    ''' only its ErrorCode and ErrorMessage. An exception raised inside the Try block becomes those
    ''' two fields instead of a SOAP fault, so callers must read the fields rather than wait for a
    ''' fault.
    ''' </summary>
    <WebMethod(Description:="Web service used to Add Notes for the PCN selected , that Receives RequestInfo class object who contains required information to add notes,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function AddNotes(objRequest As AddNotesRequestInfo) As AddNotesResponseInfo

        Dim Result As New AddNotesResponseInfo
        ' The business object is created outside the Try block. A failure in its constructor, or
        ' in the assignment below, reaches ASP.NET as a SOAP fault instead of being reported in
        ' Result.
        Dim objPcn As New torriZa.BO.BO_Object

        Dim tempPcn As torriZa.BO.BO_Object
        ' tempPcn becomes a second reference to the same instance, not a copy. The response later
        ' read through objPcn is therefore the one produced by tempPcn.AddNotes.
        tempPcn = objPcn
        ' The request has to be attached before the call, because AddNotes takes no arguments and
        ' this property is the only input this method gives it.
        tempPcn.AddNotesRequestInfo = objRequest

        Try
            tempPcn.AddNotes()

            ' If the business object leaves AddNotesResponseInfo as Nothing, this line throws. The
            ' Catch below then reports the resulting NullReferenceException in the same two
            ' fields.
            Result.ErrorCode = objPcn.AddNotesResponseInfo.ErrorCode
            Result.ErrorMessage = objPcn.AddNotesResponseInfo.ErrorMessage
        Catch errException As Exception
            ' Inside a Catch block Visual Basic fills the Err object from the caught exception.
            ' Err.Number is numeric and is converted to text to fit the String ErrorCode.
            Result.ErrorCode = Err.Number
            Result.ErrorMessage = errException.Message
        End Try
        ' Both locals point at one instance, so clearing them only drops this method's references
        ' before the response is returned.
        tempPcn = Nothing
        objPcn = Nothing
        Return Result
    End Function

End Class
''' <summary>
''' This class is serialized as the SOAP response body. The XmlRoot and XmlElement names fix the
''' element names that callers see.
''' </summary>
<XmlRoot("AddNotesResponseInfo")> _
Public Class AddNotesResponseInfo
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
    ''' Both values start as empty strings so XmlSerializer always writes both elements. It would
    ''' omit the element for a string property left as Nothing.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
''' <summary>
''' XmlSerializer builds this class from the SOAP request, and each XmlElement name equals its
''' property name. An element the caller omits keeps its default: 0 for the integers, False for
''' bitPayment, DateTime.MinValue for dtEventDateTime and Nothing for the strings.
''' </summary>
<XmlRoot("AddNotesRequestInfo")> _
Public Class AddNotesRequestInfo
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intAttendantAssigned As Integer
    Private _strNotes As String
    Private _dtEventDateTime As DateTime
    Private _intStageID As Integer
    Private _intReasonID As Integer
    Private _intSourceType As Integer
    Private _bitPayment As Boolean
    Private _strDescCol As String
    Private _intEventDescID As Integer
    Private _intEventTypeID As Integer
    Private _intOperationID As Integer
    Private _strStatus As String
    Private _nvLocaleID As String
    Private _nvSourceTypeDesc As String

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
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
    <XmlElement("intAttendantAssigned")> _
    Public Property intAttendantAssigned() As Integer
        Get
            Return _intAttendantAssigned
        End Get
        Set(ByVal Value As Integer)
            _intAttendantAssigned = Value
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
    ''' <summary>
    ''' DateTime is a value type, so a missing dtEventDateTime cannot be told apart from one
    ''' explicitly sent as DateTime.MinValue.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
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
    ''' <summary>
    ''' bitPayment maps to xs:boolean, so the element accepts true, false, 1 or 0.
    ''' </summary>
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
        End Set
    End Property
    <XmlElement("intSourceType")> _
    Public Property intSourceType() As Integer
        Get
            Return _intSourceType
        End Get
        Set(ByVal Value As Integer)
            _intSourceType = Value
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
    <XmlElement("nvSourceTypeDesc")> _
    Public Property nvSourceTypeDesc() As String
        Get
            Return _nvSourceTypeDesc
        End Get
        Set(ByVal Value As String)
            _nvSourceTypeDesc = Value
        End Set
    End Property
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
    ''' XmlSerializer needs this public parameterless constructor to create the object before it
    ''' reads elements into the properties.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
