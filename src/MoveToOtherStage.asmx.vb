Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebServiceAttribute(Namespace:="http://www.ticketing.example/", Description:="This web service contains the function to Add Notes  to selected PCN.")> _
Public Class MoveToOtherStage
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Follows the same shape as the other stage methods. A new business object per call receives
    ''' the whole request and runs the stage move, and only its error code and message are copied
    ''' into the reply built here.
    ''' </summary>
    <WebMethod(Description:="Web service used to move any object to other stage.")> _
    Public Function cd(ByVal objRequest As MoveToOtherStageRequestInfo) As MoveToOtherStageResponseInfo
        Dim objResponse As New MoveToOtherStageResponseInfo
        With New torriZa.BO.BO_Object()
            ' None of the thirteen request values is checked or defaulted before this point. A
            ' missing element therefore reaches the business layer as 0, False or Nothing.
            .moveToOtherStageRequestInfo = objRequest
            Try
                .MoveToOtherStage()
                ' The response property is written with a lower-case "m", as in the request
                ' assignment above. VB identifiers ignore case, so both bind to the business
                ' class's members however that class capitalises them.
                objResponse.ErrorCode = .moveToOtherStageResponseInfo.ErrorCode
                objResponse.ErrorMessage = .moveToOtherStageResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Any exception, including one thrown while reading the business response, ends
                ' here. Its VB error number is sent as a string (for example "5"), so callers see
                ' a reply rather than a SOAP fault.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function
End Class

''' <summary>
''' Serialized under this root name, with each property mapped to an element of the same name.
''' </summary>
<Serialization.XmlRoot("MoveToOtherStageResponseInfo")> _
Public Class MoveToOtherStageResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Starting with empty strings gives both fields a value before cd assigns them. On success
    ''' they are overwritten with the business object's values, which may be Nothing.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' Carries every input passed to the stage move. No field has an initializer, so any element left
''' out of the request keeps its type default: 0 for the integers, False for bitPayment, and Nothing
''' for the strings.
''' </summary>
<Serialization.XmlRoot("MoveToOtherStageRequestInfo")> _
Public Class MoveToOtherStageRequestInfo
    Private _intObjectID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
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

    <Serialization.XmlElement("intObjectID")> _
    Public Property intObjectID() As Integer
        Get
            Return _intObjectID
        End Get
        Set(ByVal value As Integer)
            _intObjectID = value
        End Set
    End Property

    ''' <summary>
    ''' The element name here ends in a capital "D", whereas the ticket-marking request uses
    ''' intAttendantId. XML matching is case-sensitive, so each request must use its own spelling.
    ''' </summary>
    <Serialization.XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    <Serialization.XmlElement("strStatus")> _
    Public Property strStatus() As String
        Get
            Return _strStatus
        End Get
        Set(ByVal value As String)
            _strStatus = value
        End Set
    End Property

    <Serialization.XmlElement("strDescCol")> _
    Public Property strDescCol() As String
        Get
            Return _strDescCol
        End Get
        Set(ByVal value As String)
            _strDescCol = value
        End Set
    End Property

    ''' <summary>
    ''' bitPayment is an xs:boolean in the XML. Only true, false, 1 or 0 deserialize; any other text
    ''' fails before cd runs, so the caller gets a SOAP fault instead of an ErrorCode.
    ''' </summary>
    <Serialization.XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property

    <Serialization.XmlElement("intSourceType")> _
    Public Property intSourceType() As Integer
        Get
            Return _intSourceType
        End Get
        Set(ByVal value As Integer)
            _intSourceType = value
        End Set
    End Property

    <Serialization.XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property

    <Serialization.XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    <Serialization.XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal value As Integer)
            _intOperationID = value
        End Set
    End Property

    <Serialization.XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to rebuild the request from XML. This
    ''' one does nothing, so every field holds its default until its element is read.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
