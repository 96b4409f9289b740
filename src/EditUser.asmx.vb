Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports System.Web
Imports System.Web.UI
Imports System.Xml.Serialization

''' <summary>
''' SOAP endpoint that passes an EditUserRequestInfo to BO_Attendant and returns only the resulting
''' status code and message.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Edit User.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class EditUser
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' Attaches the request, calls EditUser on the business object, then copies its ErrorCode and
    ''' ErrorMessage into a new response.
    ''' </summary>
    <WebMethod(Description:="EditUser Web service method to Edit User details.")> _
    Public Function EditUser(ByVal objRequest As EditUserRequestInfo) As EditUserResponseInfo
        ' EditUserResponseInfo has no constructor, so both fields start as Nothing. Each is
        ' assigned below, either from the business object or from the caught exception.
        Dim objResponse As New EditUserResponseInfo
        Dim objAttendant As New BO_Attendant
        With objAttendant
            ' BO_Attendant.EditUser takes no arguments, so the request must be set on the object
            ' before the call.
            .EditUserRequestInfo = objRequest
            Try
                .EditUser()
                objResponse.ErrorCode = objAttendant.EditUserResponseInfo.ErrorCode
                objResponse.ErrorMessage = objAttendant.EditUserResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number holds the Visual Basic error number for the caught exception and is
                ' stored as text in ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function

End Class
''' <summary>
''' Input message for EditUser. XmlSerializer matches each element name below to a property,
''' case-sensitively. An element that is left out keeps its type's default: 0 for Integer, False for
''' Boolean, Nothing for String.
''' </summary>
<XmlRoot("EditUserRequestInfo")> Public Class EditUserRequestInfo
    ''' <summary>
    ''' These are plain backing fields with no checks, so every value reaches the business layer
    ''' exactly as it was deserialized.
    ''' </summary>
    Private _intAttendantID As Integer
    Private _nvAttendantName As String
    Private _nvLoginPrintID As String
    ''' <summary>
    ''' nvPasswordHash and strUsedPasswordHash are stored as strings exactly as received; no hashing
    ''' or comparison happens in this class.
    ''' </summary>
    Private _nvPasswordHash As String
    Private _nvEmailAddress As String
    Private _nvPhoneNumberForDocuments As String
    Private _intGroupID As Integer
    Private _nvSecurityMechanism As String
    Private _strUsedPasswordHash As String
    ''' <summary>
    ''' The organisation arrives twice, as intOrganizationID (Integer) and nvOrganizationID
    ''' (String). They are separate elements, and neither is derived from the other here.
    ''' </summary>
    Private _intOrganizationID As Integer
    Private _bitAttendantIsActiveOnStreet As Boolean
    Private _bitAttendantIsActive As Boolean
    Private _nvLocaleID As String
    Private _nvOrganizationID As String
    ''' <summary>
    ''' intLoggedAttendantID is a separate input from intAttendantID. This class does not compare
    ''' the two.
    ''' </summary>
    Private _intLoggedAttendantID As Integer
    ''' <summary>
    ''' bitAdmin, like the other Boolean flags here, is False whenever its element is missing.
    ''' </summary>
    Private _bitAdmin As Boolean
    Private _nvLocalizationNames As String

    ''' <summary>
    ''' nvLocalizationNames is kept as a single string; any structure inside it is not parsed here.
    ''' </summary>
    <XmlElement("nvLocalizationNames")> Public Property nvLocalizationNames() As String
        Get
            Return _nvLocalizationNames
        End Get
        Set(ByVal value As String)
            _nvLocalizationNames = value
        End Set
    End Property

    <XmlElement("intAttendantID")> Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <XmlElement("intLoggedAttendantID")> Public Property intLoggedAttendantID() As Integer
        Get
            Return _intLoggedAttendantID
        End Get
        Set(ByVal value As Integer)
            _intLoggedAttendantID = value
        End Set
    End Property
    <XmlElement("intOrganizationID")> Public Property intOrganizationID() As Integer
        Get
            Return _intOrganizationID
        End Get
        Set(ByVal value As Integer)
            _intOrganizationID = value
        End Set
    End Property
    <XmlElement("strUsedPasswordHash")> Public Property strUsedPasswordHash() As String
        Get
            Return _strUsedPasswordHash
        End Get
        Set(ByVal value As String)
            _strUsedPasswordHash = value
        End Set
    End Property
    <XmlElement("nvAttendantName")> Public Property nvAttendantName() As String
        Get
            Return _nvAttendantName
        End Get
        Set(ByVal value As String)
            _nvAttendantName = value
        End Set
    End Property
    <XmlElement("bitAttendantIsActive")> Public Property bitAttendantIsActive() As Boolean
        Get
            Return _bitAttendantIsActive
        End Get
        Set(ByVal value As Boolean)
            _bitAttendantIsActive = value
        End Set
    End Property
    <XmlElement("bitAttendantIsActiveOnStreet")> Public Property bitAttendantIsActiveOnStreet() As Boolean
        Get
            Return _bitAttendantIsActiveOnStreet
        End Get
        Set(ByVal value As Boolean)
            _bitAttendantIsActiveOnStreet = value
        End Set
    End Property
    <XmlElement("nvLoginPrintID")> Public Property nvLoginPrintID() As String
        Get
            Return _nvLoginPrintID
        End Get
        Set(ByVal value As String)
            _nvLoginPrintID = value
        End Set
    End Property
    <XmlElement("nvPasswordHash")> Public Property nvPasswordHash() As String
        Get
            Return _nvPasswordHash
        End Get
        Set(ByVal value As String)
            _nvPasswordHash = value
        End Set
    End Property
    <XmlElement("nvEmailAddress")> Public Property nvEmailAddress() As String
        Get
            Return _nvEmailAddress
        End Get
        Set(ByVal value As String)
            _nvEmailAddress = value
        End Set
    End Property
    <XmlElement("nvPhoneNumberForDocuments")> Public Property nvPhoneNumberForDocuments() As String
        Get
            Return _nvPhoneNumberForDocuments
        End Get
        Set(ByVal value As String)
            _nvPhoneNumberForDocuments = value
        End Set
    End Property
    <XmlElement("intGroupID")> Public Property intGroupID() As Integer
        Get
            Return _intGroupID
        End Get
        Set(ByVal value As Integer)
            _intGroupID = value
        End Set
    End Property
    <XmlElement("nvSecurityMechanism")> Public Property nvSecurityMechanism() As String
        Get
            Return _nvSecurityMechanism
        End Get
        Set(ByVal value As String)
            _nvSecurityMechanism = value
        End Set
    End Property
    <XmlElement("nvLocaleID")> Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    <XmlElement("nvOrganizationID")> Public Property nvOrganizationID() As String
        Get
            Return _nvOrganizationID
        End Get
        Set(ByVal value As String)
            _nvOrganizationID = value
        End Set
    End Property

    <XmlElement("bitAdmin")> Public Property bitAdmin() As Boolean
        Get
            Return _bitAdmin
        End Get
        Set(ByVal value As Boolean)
            _bitAdmin = value
        End Set
    End Property
End Class

''' <summary>
''' Reply message with no constructor. An ErrorCode or ErrorMessage left as Nothing is omitted from
''' the serialized XML instead of being sent as an empty element.
''' </summary>
<XmlRoot("EditUserResponseInfo")> Public Class EditUserResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
