' Defines the request and response types for marking a statutory declaration accepted, which the
' XML serializer reads and writes for the SOAP layer. The web service class is inside a #If False
' block, so it is not compiled. As written, it would set the request on BO_TicketTMA2004, call
' MarkStatDecAcceptedTMA2004, copy back the code and message, and turn an exception into a
' response. The serializer needs public parameterless constructors and read-write properties on
' both info classes.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO

#If False Then ' the service is built from MarkStatDecAcceptedTMA2004.asmx.vb
''' <summary>
''' The compiler skips everything up to #End If, so edits in this block have no effect at run time.
''' </summary>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ToolboxItem(False)> _
<WebService(Namespace:="http://www.pcnservice.example/", Description:="This web service contains the functions for Mark Statutory Declaration Accepted operation for TMA 2004.")> _
Public Class MarkStatDecAcceptedTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Decl Accepted operation for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkStatDecAcceptedTMA2004(ByVal objRequest As MarkStatDecAcceptedTMA2004RequestInfo) As MarkStatDecAcceptedTMA2004ResponseInfo

        'Typical operation, no changes required. Create new response object
        Dim objResponse As New MarkStatDecAcceptedTMA2004ResponseInfo

        Dim obj As New BO_TicketTMA2004()
        With obj
            .MarkStatDecAcceptedTMA2004RequestInfo = objRequest
            Try
                .MarkStatDecAcceptedTMA2004()
                ' Inside the With block, the leading dot reads from the business object. A failure
                ' reported through its response still returns normally.
                objResponse.ErrorCode = .MarkStatDecAcceptedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = .MarkStatDecAcceptedTMA2004ResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Err reflects the caught exception in this Catch block, and its Number is
                ' converted to text for ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With

        'Typical operation, finally Return the ResponseInfo class object back to the calling function 
        Return objResponse
    End Function

End Class
#End If

''' <summary>
''' The root element name leaves out TMA2004, so it differs from the class name. The XmlElement
''' strings fix each member's wire name.
''' </summary>
<System.Xml.Serialization.XmlRoot("MarkStatDecAcceptedRequestInfo")> _
Public Class MarkStatDecAcceptedTMA2004RequestInfo
    Private _intAttendantID As Integer
    <System.Xml.Serialization.XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    Private _intTicketID As Integer
    <System.Xml.Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is a String while the property is an Integer, so every get and set
    ''' converts between text and number; for example, setting 12 stores "12", and reading converts
    ''' it back to 12.
    ''' </summary>
    Private _intStageID As String
    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property
    ''' <summary>
    ''' An absent element leaves DateTime.MinValue, because DateTime cannot be Nothing.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    Private _strNotes As String
    <System.Xml.Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property
    Private _intReasonID As Integer
    <System.Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    Public Sub New()

    End Sub


End Class

''' <summary>
''' As with the request, the root element name leaves out TMA2004. Both fields start as Nothing and
''' are omitted from the XML until they are set.
''' </summary>
<System.Xml.Serialization.XmlRoot("MarkStatDecAcceptedResponseInfo")> _
Public Class MarkStatDecAcceptedTMA2004ResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <System.Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' The XML serializer needs this parameterless constructor to create the response before it
    ''' writes it.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
