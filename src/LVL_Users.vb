Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' XML data contract read and written by XmlSerializer: the XmlRoot name fixes the root element,
''' and each XmlElement name is the element a client must send. XmlSerializer needs the implicit
''' public parameterless constructor and public read-write properties, so removing either breaks
''' serialization.
''' </summary>
<XmlRoot("AddNewUserRequestInfo")> _
Public Class AddNewUserRequestInfo
    ''' <summary>
    ''' The fields are only backing storage. No validation happens in this class, so any value the
    ''' XML carries, including empty strings, reaches whatever consumes the object.
    ''' </summary>
    Private _intAttendantID As Integer
    Private _nvAttendantName As String
    Private _nvLoginPrintID As String
    Private _nvPasswordHash As String
    Private _nvEmailAddress As String
    Private _nvPhoneNumberForDocuments As String
    Private _intGroupID As Integer
    Private _nvSecurityMechanism As String
    Private _strUsedPasswordHash As String
    Private _intOrganizationID As Integer
    Private _bitAttendantIsActiveOnStreet As Boolean
    Private _bitAttendantIsActive As Boolean
    Private _nvLocaleID As String
    Private _nvOrganizationID As String
    Private _bitAdmin As Boolean
    Private _nvLocalizationNames As String

    ''' <summary>
    ''' An element missing from the incoming XML leaves its property at the default: 0 for Integer,
    ''' False for Boolean, and Nothing for String.
    ''' </summary>
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    <XmlElement("nvLocalizationNames")> _
    Public Property nvLocalizationNames() As String
        Get
            Return _nvLocalizationNames
        End Get
        Set(ByVal Value As String)
            _nvLocalizationNames = Value
        End Set
    End Property
    ''' <summary>
    ''' The organisation appears twice, as an Integer here and as a String under nvOrganizationID.
    ''' They are stored independently and nothing here keeps them in step.
    ''' </summary>
    <XmlElement("intOrganizationID")> _
    Public Property intOrganizationID() As Integer
        Get
            Return _intOrganizationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganizationID = Value
        End Set
    End Property
    ''' <summary>
    ''' Both hash properties are plain strings passed through as received; this class neither
    ''' computes nor compares them.
    ''' </summary>
    <XmlElement("strUsedPasswordHash")> _
    Public Property strUsedPasswordHash() As String
        Get
            Return _strUsedPasswordHash
        End Get
        Set(ByVal Value As String)
            _strUsedPasswordHash = Value
        End Set
    End Property
    <XmlElement("nvAttendantName")> _
    Public Property nvAttendantName() As String
        Get
            Return _nvAttendantName
        End Get
        Set(ByVal Value As String)
            _nvAttendantName = Value
        End Set
    End Property
    ''' <summary>
    ''' Boolean elements must hold XML boolean text (true, false, 1 or 0). Any other value makes
    ''' XmlSerializer reject the whole message.
    ''' </summary>
    <XmlElement("bitAttendantIsActive")> _
    Public Property bitAttendantIsActive() As Boolean
        Get
            Return _bitAttendantIsActive
        End Get
        Set(ByVal Value As Boolean)
            _bitAttendantIsActive = Value
        End Set
    End Property
    <XmlElement("bitAttendantIsActiveOnStreet")> _
    Public Property bitAttendantIsActiveOnStreet() As Boolean
        Get
            Return _bitAttendantIsActiveOnStreet
        End Get
        Set(ByVal Value As Boolean)
            _bitAttendantIsActiveOnStreet = Value
        End Set
    End Property
    <XmlElement("nvLoginPrintID")> _
    Public Property nvLoginPrintID() As String
        Get
            Return _nvLoginPrintID
        End Get
        Set(ByVal Value As String)
            _nvLoginPrintID = Value
        End Set
    End Property
    <XmlElement("nvPasswordHash")> _
    Public Property nvPasswordHash() As String
        Get
            Return _nvPasswordHash
        End Get
        Set(ByVal Value As String)
            _nvPasswordHash = Value
        End Set
    End Property
    <XmlElement("nvEmailAddress")> _
    Public Property nvEmailAddress() As String
        Get
            Return _nvEmailAddress
        End Get
        Set(ByVal Value As String)
            _nvEmailAddress = Value
        End Set
    End Property
    <XmlElement("nvPhoneNumberForDocuments")> _
    Public Property nvPhoneNumberForDocuments() As String
        Get
            Return _nvPhoneNumberForDocuments
        End Get
        Set(ByVal Value As String)
            _nvPhoneNumberForDocuments = Value
        End Set
    End Property
    <XmlElement("intGroupID")> _
    Public Property intGroupID() As Integer
        Get
            Return _intGroupID
        End Get
        Set(ByVal Value As Integer)
            _intGroupID = Value
        End Set
    End Property
    <XmlElement("nvSecurityMechanism")> _
    Public Property nvSecurityMechanism() As String
        Get
            Return _nvSecurityMechanism
        End Get
        Set(ByVal Value As String)
            _nvSecurityMechanism = Value
        End Set
    End Property
    ''' <summary>
    ''' Element names are case-sensitive, so a client sending nvLocaleId instead of nvLocaleID
    ''' leaves this property Nothing.
    ''' </summary>
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
    <XmlElement("nvOrganizationID")> _
    Public Property nvOrganizationID() As String
        Get
            Return _nvOrganizationID
        End Get
        Set(ByVal Value As String)
            _nvOrganizationID = Value
        End Set
    End Property
    <XmlElement("bitAdmin")> _
    Public Property bitAdmin() As Boolean
        Get
            Return _bitAdmin
        End Get
        Set(ByVal Value As Boolean)
            _bitAdmin = Value
        End Set
    End Property

End Class

''' <summary>
''' Reply message with only an error code and an error message, both strings. A property left
''' Nothing is omitted from the serialized XML.
''' </summary>
<XmlRoot("AddNewUserResponseInfo")> _
Public Class AddNewUserResponseInfo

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
