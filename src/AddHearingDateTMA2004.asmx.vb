' Exposes one SOAP operation that takes an XML-serialized hearing-date request for a ticket,
' passes it to BO_TicketTMA2004, and returns a response that holds only an error code and message.
' The web method sets the request on a new business object, calls its AddHearingDateTMA2004
' method, and then copies the code and message out of that object's own response. Any exception
' thrown during that call is caught and turned into a normal response instead of a SOAP fault, so
' callers must read ErrorCode to learn the outcome. The XML serializer needs public parameterless
' constructors and read-write properties on both info classes.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO

<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://www.pcnservice.example/", Description:="This web service contains the functions for Add Hearing Date operation for TMA 2004.")> _
Public Class AddHearingDateTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Add Hearing Date operation for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function AddHearingDateTMA2004(ByVal objRequest As AddHearingDateTMA2004RequestInfo) As AddHearingDateTMA2004ResponseInfo

        'Typical operation, no changes required. Create new response object
        Dim objResponse As New AddHearingDateTMA2004ResponseInfo

        Dim obj As New BO_TicketTMA2004()
        With obj
            ' The business method below takes no arguments, so its input goes in through this
            ' property and its result comes back through AddHearingDateTMA2004ResponseInfo on the
            ' same object.
            .AddHearingDateTMA2004RequestInfo = objRequest
            Try
                .AddHearingDateTMA2004()
                ' A failure that the business layer reports in its response, without throwing,
                ' reaches the caller here as an ordinary return.
                objResponse.ErrorCode = obj.AddHearingDateTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = obj.AddHearingDateTMA2004ResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Inside a VB Catch block, Err reflects the caught exception. Its integer Number
                ' is converted to text for the string ErrorCode, and the message comes from the
                ' exception itself.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' This only clears the local reference; the business object is left to garbage collection.
        obj = Nothing

        'Typical operation, finally Return the ResponseInfo class object back to the calling function 
        Return objResponse
    End Function

End Class

''' <summary>
''' Each XmlElement string fixes the element name on the wire, so renaming a property keeps the
''' contract but editing an attribute string changes it. Integer and DateTime members are value
''' types, so an element left out of the request arrives as 0 or DateTime.MinValue, while strings
''' stay Nothing.
''' </summary>
<System.Xml.Serialization.XmlRoot("AddHearingDateTMA2004RequestInfo")> _
Public Class AddHearingDateTMA2004RequestInfo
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
    Private _intStageID As Integer
    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property
    Private _intnewStageID As Integer
    <System.Xml.Serialization.XmlElement("intnewStageID")> _
    Public Property intnewStageID() As Integer
        Get
            Return _intnewStageID
        End Get
        Set(ByVal Value As Integer)
            _intnewStageID = Value
        End Set
    End Property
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
    Private _dtHearingDate As DateTime
    <System.Xml.Serialization.XmlElement("dtHearingDate")> _
    Public Property dtHearingDate() As DateTime
        Get
            Return _dtHearingDate
        End Get
        Set(ByVal Value As DateTime)
            _dtHearingDate = Value
        End Set
    End Property
    Private _nvCaseNumber As String
    <System.Xml.Serialization.XmlElement("nvCaseNumber")> _
    Public Property nvCaseNumber() As String
        Get
            Return _nvCaseNumber
        End Get
        Set(ByVal Value As String)
            _nvCaseNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' The XML serializer needs this parameterless constructor to create the object before it sets
    ''' the properties.
    ''' </summary>
    Public Sub New()

    End Sub


End Class

''' <summary>
''' ErrorCode is text, so numeric exception numbers and codes from the business layer share one
''' field. Both fields start as Nothing, and the serializer leaves a Nothing string out of the XML.
''' </summary>
<System.Xml.Serialization.XmlRoot("AddHearingDateTMA2004ResponseInfo")> _
Public Class AddHearingDateTMA2004ResponseInfo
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

    Public Sub New()

    End Sub
End Class
