Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Exposes one SOAP operation that unassigns a ticket, and defines its request and response types
''' in the same file. UnassignObject hands the request to a new BO_Object and calls Unassign. It
''' then copies the error code and message from the object's UnassignObjectResponseInfo into a fresh
''' response. Any exception thrown by Unassign becomes a code and message in that response instead
''' of a SOAP fault. The request type carries identifiers, notes, stage and event details, flags and
''' a locale, each mapped to an XML element with the same name, and the response type holds only the
''' error pair.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.parkingservice.example/", Description:="This web service contains the function to Unassign selected Ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class UnassignTicket
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Web service method to perform ticket Unassignment , that Receives RequestInfo class object who contains required information to peform unassignemt on ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function UnassignObject(ByVal objRequest As UnassignObjectRequestInfo) As UnassignObjectResponseInfo
        Dim objResponse As New UnassignObjectResponseInfo()
        ' A new business object is created for each call, so no business object state carries over
        ' between requests.
        Dim objBO_Object As New BO_Object

        With objBO_Object
            .UnassignObjectRequestInfo = objRequest

            Try
                .Unassign()
                ' Reads the outcome from BO_Object's UnassignObjectResponseInfo property after
                ' Unassign returns. Copying field by field keeps the returned response a separate
                ' object from the business object's own instance.
                objResponse.ErrorCode = objBO_Object.UnassignObjectResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_Object.UnassignObjectResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The Visual Basic runtime fills Err.Number from the caught exception, and the
                ' number is converted to a string.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Object = Nothing
        Return objResponse
    End Function
End Class

''' <summary>
''' Holds the outcome of the unassign operation as an error code and message pair.
''' </summary>
<XmlRoot("UnassignObjectResponseInfo")>
Public Class UnassignObjectResponseInfo

    Dim _ErrorCode As String
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    Dim _ErrorMessage As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Both properties start as empty strings, so a value left unset is sent as an empty element
    ''' rather than being left out.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' Input for the unassign operation. XmlSerializer fills only the elements present, so omitted
''' integers read 0, the Booleans False, the strings Nothing and dtEventDateTime DateTime.MinValue.
''' </summary>
<XmlRoot("UnassignObjectRequestInfo")>
Public Class UnassignObjectRequestInfo

    Dim _intTicketID As Integer
    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    Dim _intAttendantID As Integer
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    ''' <summary>
    ''' There are two notes properties, strNotes and strEventNotes, each with its own element, and
    ''' setting one does not set the other.
    ''' </summary>
    Dim _strNotes As String
    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    Dim _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    Dim _intStageID As Integer
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    Dim _intReasonID As Integer
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    Dim _intOperationID As Integer
    <XmlElement("intOperationID")>
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal value As Integer)
            _intOperationID = value
        End Set
    End Property

    ''' <summary>
    ''' An integer with no range check here. An omitted element leaves it at 0.
    ''' </summary>
    Dim _intSourceType As Integer
    <XmlElement("intSourceType")>
    Public Property intSourceType() As Integer
        Get
            Return _intSourceType
        End Get
        Set(ByVal value As Integer)
            _intSourceType = value
        End Set
    End Property

    ''' <summary>
    ''' boolIsSaveStage and bitPayment are plain flags, and both default to False when their
    ''' elements are missing.
    ''' </summary>
    Dim _boolIsSaveStage As Boolean
    <XmlElement("boolIsSaveStage")>
    Public Property boolIsSaveStage() As Boolean
        Get
            Return _boolIsSaveStage
        End Get
        Set(ByVal Value As Boolean)
            _boolIsSaveStage = Value
        End Set
    End Property

    ''' <summary>
    ''' The p-prefixed properties through pintEventTypeID are serialized like the rest. pstrStatus
    ''' and pstrDescCol default to Nothing, and the two ids default to 0.
    ''' </summary>
    Dim _pstrStatus As String
    <XmlElement("pstrStatus")>
    Public Property pstrStatus() As String
        Get
            Return _pstrStatus
        End Get
        Set(ByVal Value As String)
            _pstrStatus = Value
        End Set
    End Property

    Dim _pstrDescCol As String
    <XmlElement("pstrDescCol")>
    Public Property pstrDescCol() As String
        Get
            Return _pstrDescCol
        End Get
        Set(ByVal Value As String)
            _pstrDescCol = Value
        End Set
    End Property

    Dim _pintEventDescID As Integer
    <XmlElement("pintEventDescID")>
    Public Property pintEventDescID() As Integer
        Get
            Return _pintEventDescID
        End Get
        Set(ByVal Value As Integer)
            _pintEventDescID = Value
        End Set
    End Property

    Dim _pintEventTypeID As Integer
    <XmlElement("pintEventTypeID")>
    Public Property pintEventTypeID() As Integer
        Get
            Return _pintEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _pintEventTypeID = Value
        End Set
    End Property

    Dim _strEventNotes As String
    <XmlElement("strEventNotes")>
    Public Property strEventNotes() As String
        Get
            Return _strEventNotes
        End Get
        Set(ByVal Value As String)
            _strEventNotes = Value
        End Set
    End Property

    Dim _bitPayment As Boolean
    <XmlElement("bitPayment")>
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property

    ''' <summary>
    ''' nvSourceTypeDesc is a free string alongside intSourceType, and nothing here keeps the two
    ''' consistent.
    ''' </summary>
    Dim _nvSourceTypeDesc As String
    <XmlElement("nvSourceTypeDesc")>
    Public Property nvSourceTypeDesc() As String
        Get
            Return _nvSourceTypeDesc
        End Get
        Set(ByVal value As String)
            _nvSourceTypeDesc = value
        End Set
    End Property

    ''' <summary>
    ''' The locale string is passed on as sent. An omitted element leaves it as Nothing.
    ''' </summary>
    Dim _nvLocaleID As String
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer requires this public parameterless constructor. It sets no values, so every
    ''' property starts at its type default.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
