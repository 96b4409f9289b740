' Exposes one SOAP web method that passes a change-of-owner-address request for a ticket to
' BO_TicketTMA2004 and returns its error code and message. The request object is placed on the
' business object before its ChangeOwnerAddressCCTVBusLaneTMA2004 method runs. The business
' object's own response is then copied field by field into a fresh response. Any exception thrown
' by that call is caught and turned into an error code and message instead of a SOAP fault. The
' two XML-serializable classes define the wire shape of the request and response.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.WebService
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' WebService for the Web Service ChangeOwnerAddressCCTVBusLaneTMA2004.asmx
''' Contains the function required for changing the ownder Address after the Owner Called the Council
''' </summary>
''' <remarks></remarks>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Change Owner Address CCTV Bus Lane details.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class ChangeOwnerAddressCCTVBusLaneTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Callers learn the outcome from ErrorCode and ErrorMessage; exceptions from the business call
    ''' do not reach them as faults.
    ''' </summary>
    <WebMethod(Description:="Web service used to Change Owner Address CCTV Bus Lane for the PCN selected , that Receives RequestInfo class object who contains required information to Change Owner Address CCTV Moving Contravention,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function cu(ByVal objRequest As ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo) As ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo
        Dim objResponse As New ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo
        Dim objTicket As New BO_TicketTMA2004
        With objTicket
            ' The call below reads its inputs from this property, so the request must be attached
            ' first. This assignment sits outside the Try, so a failure here is not turned into an
            ' error response.
            .ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo = objRequest
            Try
                .ChangeOwnerAddressCCTVBusLaneTMA2004()
                ' Copies the business object's result. If that object left its response property
                ' as Nothing, this read throws and the Catch below reports it.
                objResponse.ErrorCode = objTicket.ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err is filled from the caught exception, so this stores the Visual Basic error
                ' number as text, for example 91 for a NullReferenceException.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' Only clears the local reference; no Dispose call is made on the ticket object.
        objTicket = Nothing
        ' Assigning to the function name sets the return value.
        cu = objResponse
    End Function


End Class

''' <summary>
''' Returned to the client; both fields are strings, so codes are carried as text.
''' </summary>
<XmlRoot("ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo")> _
Public Class ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo
    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Starting both fields as empty strings means both elements are still written when neither is
    ''' assigned, because the XML serializer omits string members left as Nothing.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' When serialized on its own, the root element is ChangeOwnerAddressBusLaneRequestInfo rather than
''' the class name.
''' </summary>
<XmlRoot("ChangeOwnerAddressBusLaneRequestInfo")> _
Public Class ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo
    Private _intTicketID As Integer
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            intAttendantID = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            strNotes = _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    ''' <summary>
    ''' A non-nullable DateTime, so a request that omits this element arrives as DateTime.MinValue.
    ''' Omitted integer fields likewise arrive as 0.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    Private _intStageID As Integer
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    Private _intReasonID As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    Private _strNewName As String
    <XmlElement("strNewName")> _
    Public Property strNewName() As String
        Get
            strNewName = _strNewName
        End Get
        Set(ByVal Value As String)
            _strNewName = Value
        End Set
    End Property

    ''' <summary>
    ''' Five free-text address lines plus postcode and country. Each is Nothing when its element is
    ''' absent, and none is checked here.
    ''' </summary>
    Private _strNewAddress1 As String
    <XmlElement("strNewAddress1")> _
    Public Property strNewAddress1() As String
        Get
            strNewAddress1 = _strNewAddress1
        End Get
        Set(ByVal Value As String)
            _strNewAddress1 = Value
        End Set
    End Property

    Private _strNewAddress2 As String
    <XmlElement("strNewAddress2")> _
    Public Property strNewAddress2() As String
        Get
            strNewAddress2 = _strNewAddress2
        End Get
        Set(ByVal Value As String)
            _strNewAddress2 = Value
        End Set
    End Property

    Private _strNewAddress3 As String
    <XmlElement("strNewAddress3")> _
    Public Property strNewAddress3() As String
        Get
            strNewAddress3 = _strNewAddress3
        End Get
        Set(ByVal Value As String)
            _strNewAddress3 = Value
        End Set
    End Property

    Private _strNewAddress4 As String
    <XmlElement("strNewAddress4")> _
    Public Property strNewAddress4() As String
        Get
            strNewAddress4 = _strNewAddress4
        End Get
        Set(ByVal Value As String)
            _strNewAddress4 = Value
        End Set
    End Property

    Private _strNewAddress5 As String
    <XmlElement("strNewAddress5")> _
    Public Property strNewAddress5() As String
        Get
            strNewAddress5 = _strNewAddress5
        End Get
        Set(ByVal Value As String)
            _strNewAddress5 = Value
        End Set
    End Property

    Private _strNewPostcode As String
    <XmlElement("strNewPostcode")> _
    Public Property strNewPostcode() As String
        Get
            strNewPostcode = _strNewPostcode
        End Get
        Set(ByVal Value As String)
            _strNewPostcode = Value
        End Set
    End Property

    Private _strNewCountry As String
    <XmlElement("strNewCountry")> _
    Public Property strNewCountry() As String
        Get
            strNewCountry = _strNewCountry
        End Get
        Set(ByVal Value As String)
            _strNewCountry = Value
        End Set
    End Property

End Class
