' Exposes one SOAP web method that passes a change of owner name and address for a ticket to
' BO_TicketTMA2004 and returns only an error code and message. The method stores the request on
' the business object, calls that object's ChangeOwnerAddressCCTVParkingEnforcementTMA2004 method,
' then copies the code and message from its response info. This order matters because the business
' object reads its request property and fills its response property; it takes no arguments. The
' other two classes define the XML shapes of that request and response.
Imports System.Web.Services
Imports System.Xml.Serialization
Imports torriZa.BO

<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Perform Change Owner Address CCTV Parking Enforcment.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class ChangeOwnerAddressCCTVParkingEnforcementTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Exceptions from the business object are caught and turned into a normal response, so the
    ''' SOAP client gets an error code and message, not a fault.
    ''' </summary>
    <WebMethod(Description:="Web service used to Change Owner Address CCTV Parking Enforcement for the PCN selected , that Receives RequestInfo class object who contains required information to ChangeOwnerAddressCCTVMovingContra,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function ChangeOwnerAddressCCTVParkingEnforcementTMA2004(ByVal objRequest As ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo) As ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo
        Dim objResponseInfo As New ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo
        Dim objBO As New BO_TicketTMA2004
        With objBO
            ' Must be assigned before the call below, which reads this property and does not take
            ' the request as an argument.
            .ChangeOwnerAddressParkingEnforcementRequestInfo = objRequest
            Try
                .ChangeOwnerAddressCCTVParkingEnforcementTMA2004()
                ' Success and failure codes are whatever the business object's method wrote into
                ' its response info.
                objResponseInfo.ErrorCode = objBO.ChangeOwnerAddressParkingEnforcementResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objBO.ChangeOwnerAddressParkingEnforcementResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is the Visual Basic error number for the caught exception, so these
                ' codes differ in kind from the codes the business object sets.
                objResponseInfo.ErrorCode = CStr(Err.Number)
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBO = Nothing

        Return objResponseInfo
    End Function

End Class

''' <summary>
''' The reply carries only an error code and message copied from the business object or from a
''' caught exception.
''' </summary>
<XmlRootAttribute("ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo")> _
Public Class ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    ''' <summary>
    ''' Starting from empty strings makes XmlSerializer write empty ErrorCode and ErrorMessage
    ''' elements rather than leave them out when nothing was assigned.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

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

''' <summary>
''' The root element name given here is ChangeOwnerAddressCCTVParkingEnforcmentRequestInfo, not the
''' class name; any XML that depends on this attribute must use exactly that text.
''' </summary>
<XmlRootAttribute("ChangeOwnerAddressCCTVParkingEnforcmentRequestInfo")> _
Public Class ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo
    ''' <summary>
    ''' When the matching element is missing from the request XML, the integer fields hold 0, the
    ''' Date field holds DateTime.MinValue, and the string fields hold Nothing.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _dtEventDateTime As Date
    Private _intStageID As Integer
    Private _intReasonID As Integer
    Private _strNewName As String
    Private _strNewAddress1 As String
    Private _strNewAddress2 As String
    Private _strNewAddress3 As String
    Private _strNewAddress4 As String
    Private _strNewAddress5 As String
    Private _strNewPostcode As String
    Private _strNewCountry As String
    Private _strOldDetails As String

    ''' <summary>
    ''' The earlier details arrive as a single string, while the new name and address are split into
    ''' separate fields below.
    ''' </summary>
    <XmlElement("strOldDetails")> _
        Public Property strOldDetails() As String
        Get
            Return _strOldDetails
        End Get
        Set(ByVal Value As String)
            _strOldDetails = Value
        End Set
    End Property


    ''' <summary>
    ''' The new address is sent as a name, five address lines, a postcode and a country, each an
    ''' optional string.
    ''' </summary>
    <XmlElement("strNewCountry")> _
    Public Property strNewCountry() As String
        Get
            Return _strNewCountry
        End Get
        Set(ByVal Value As String)
            _strNewCountry = Value
        End Set
    End Property

    <XmlElement("strNewPostcode")> _
    Public Property strNewPostcode() As String
        Get
            Return _strNewPostcode
        End Get
        Set(ByVal Value As String)
            _strNewPostcode = Value
        End Set
    End Property

    <XmlElement("strNewAddress5")> _
    Public Property strNewAddress5() As String
        Get
            Return _strNewAddress5
        End Get
        Set(ByVal Value As String)
            _strNewAddress5 = Value
        End Set
    End Property

    <XmlElement("strNewAddress4")> _
       Public Property strNewAddress4() As String
        Get
            Return _strNewAddress4
        End Get
        Set(ByVal Value As String)
            _strNewAddress4 = Value
        End Set
    End Property

    <XmlElement("strNewAddress3")> _
       Public Property strNewAddress3() As String
        Get
            Return _strNewAddress3
        End Get
        Set(ByVal Value As String)
            _strNewAddress3 = Value
        End Set
    End Property

    <XmlElement("strNewAddress2")> _
       Public Property strNewAddress2() As String
        Get
            Return _strNewAddress2
        End Get
        Set(ByVal Value As String)
            _strNewAddress2 = Value
        End Set
    End Property

    <XmlElement("strNewAddress1")> _
        Public Property strNewAddress1() As String
        Get
            Return _strNewAddress1
        End Get
        Set(ByVal Value As String)
            _strNewAddress1 = Value
        End Set
    End Property

    <XmlElement("strNewName")> _
        Public Property strNewName() As String
        Get
            Return _strNewName
        End Get
        Set(ByVal Value As String)
            _strNewName = Value
        End Set
    End Property


    ''' <summary>
    ''' Element names match the property names exactly, so client XML must use these names, such as
    ''' intTicketID.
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

    <XmlElement("intAttendantID")> _
        Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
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
    ''' Declared as Date, not a nullable type, so a request without this element still carries
    ''' DateTime.MinValue.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
        Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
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

    ''' <summary>
    ''' The element is named intReasonID with an upper-case D, which differs from the intReasonId
    ''' element of the reissue request.
    ''' </summary>
    <XmlElement("intReasonID")> _
        Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
End Class
