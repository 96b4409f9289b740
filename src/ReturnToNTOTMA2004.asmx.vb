' Exposes one SOAP web method that passes a return-to-NTO request to BO_TicketTMA2004, runs its
' ReturnToNTOTMA2004 operation and copies back only the error code and message. The request class
' defines the XML elements a client sends, including the owner's name, address lines, post code
' and country. The response class defines the two elements returned. Success or failure is told
' only by the code and message the business object sets, because the web method adds no success
' code of its own.
Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports torriZa.BO

'''<summary>This web service contains the functions for Return To NTO operation.</summary>
<WebService([Namespace]:="http://www.parking-services.example/", Description:="This web service contains the functions for Return To NTO operation.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ReturnToNTOTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>Receives RequestInfo class object which contains required information 
    ''' to Return To NTO for the ticket. In return it will return ResponseInfo class 
    ''' object which will tell whether an operation was successfull, if not it will 
    ''' return ErrorCode and ErrorMessage.</summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Return To NTO for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Function ReturnToNTOTMA2004(ByVal objRequest As ReturnToNTOTMA2004RequestInfo) As ReturnToNTOTMA2004ResponseInfo
        Dim objResponse As New ReturnToNTOTMA2004ResponseInfo
        Dim ObjBOTicket As New BO_TicketTMA2004
        With ObjBOTicket
            ' The request is handed over through a property rather than as an argument to the
            ' call, so it has to be set before ReturnToNTOTMA2004 runs.
            .ReturnToNTOTMA2004RequestInfo = objRequest
            Try
                .ReturnToNTOTMA2004()
                ' Only the two fields are copied into the response created here, which requires
                ' the business object's response to be non-Nothing after the call. If it is
                ' Nothing, the resulting exception is caught below and reported through
                ' Err.Number.
                objResponse.ErrorCode = ObjBOTicket.ReturnToNTOTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = ObjBOTicket.ReturnToNTOTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Any exception ends here, whether it comes from the business call or from reading
                ' its response. The code is the Visual Basic error number as text and the message
                ' is the exception's own.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ObjBOTicket = Nothing
        Return objResponse

    End Function
End Class

'''<summary>Class ReturnToNTOTMA2004RequestInfo. Contains information required for 
''' return to NTO</summary>
<XmlRoot("ReturnToNTOTMA2004RequestInfo")> _
Public Class ReturnToNTOTMA2004RequestInfo

    ''' <summary>
    ''' Each field backs one public property below, and the XmlElement names on those properties,
    ''' not these field names, fix what a client must send. Any element left out keeps its type's
    ''' default: 0 for numbers, Nothing for strings and DateTime.MinValue for the date.
    ''' </summary>
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As Integer
    Private _dtEventDateTime As DateTime
    Private _nvOwnerName As String
    Private _nvOwnerAddress1 As String
    Private _nvOwnerAddress2 As String
    Private _nvOwnerAddress3 As String
    Private _nvOwnerAddress4 As String
    Private _nvOwnerAddress5 As String
    Private _nvOwnerPostCode As String
    Private _nvOwnerCountry As String
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _monAdditionalCharge As Decimal


    ''' <summary>
    ''' The element name is intAttendantId with a lower-case d, and XML names are case-sensitive. A
    ''' client sending intAttendantID would leave this value at 0.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' The ticket ID is an Integer here, so values above 2,147,483,647 cannot be deserialized into
    ''' it.
    ''' </summary>
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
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

    ''' <summary>
    ''' The XML serializer reads and writes this value in the xs:dateTime text form.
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

    <XmlElement("nvOwnerName")> _
    Public Property nvOwnerName() As String
        Get
            Return _nvOwnerName
        End Get
        Set(ByVal Value As String)
            _nvOwnerName = Value
        End Set
    End Property

    <XmlElement("nvOwnerAddress1")> _
    Public Property nvOwnerAddress1() As String
        Get
            Return _nvOwnerAddress1
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress1 = Value
        End Set
    End Property

    <XmlElement("nvOwnerAddress2")> _
   Public Property nvOwnerAddress2() As String
        Get
            Return _nvOwnerAddress2
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress2 = Value
        End Set
    End Property


    <XmlElement("nvOwnerAddress3")> _
   Public Property nvOwnerAddress3() As String
        Get
            Return _nvOwnerAddress3
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress3 = Value
        End Set
    End Property

    <XmlElement("nvOwnerAddress4")> _
   Public Property nvOwnerAddress4() As String
        Get
            Return _nvOwnerAddress4
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress4 = Value
        End Set
    End Property

    <XmlElement("nvOwnerAddress5")> _
  Public Property nvOwnerAddress5() As String
        Get
            Return _nvOwnerAddress5
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress5 = Value
        End Set
    End Property

    <XmlElement("nvOwnerPostCode")> _
  Public Property nvOwnerPostCode() As String
        Get
            Return _nvOwnerPostCode
        End Get
        Set(ByVal Value As String)
            _nvOwnerPostCode = Value
        End Set
    End Property

    <XmlElement("nvOwnerCountry")> _
 Public Property nvOwnerCountry() As String
        Get
            Return _nvOwnerCountry
        End Get
        Set(ByVal Value As String)
            _nvOwnerCountry = Value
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

    <XmlElement("intReasonID")> _
  Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    ''' <summary>
    ''' The additional charge is a Decimal, so an amount such as 12.50 keeps its exact value instead
    ''' of being rounded as a floating-point number would be.
    ''' </summary>
    <XmlElement("monAdditionalCharge")> _
 Public Property monAdditionalCharge() As Decimal
        Get
            Return _monAdditionalCharge
        End Get
        Set(ByVal Value As Decimal)
            _monAdditionalCharge = Value
        End Set
    End Property
End Class

'''<summary>Class ReturnToNTOTMA2004ResponseInfo. Keeps the error and error message returned by method</summary>
<XmlRoot("ReturnToNTOTMA2004ResponseInfo")> _
Public Class ReturnToNTOTMA2004ResponseInfo

    ''' <summary>
    ''' Neither field is initialised and the class has no constructor. A value that is never set
    ''' stays Nothing, and the XML serializer then omits its element.
    ''' </summary>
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

End Class
