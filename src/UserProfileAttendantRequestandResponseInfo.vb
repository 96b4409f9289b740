Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Xml.Serialization

''' <summary>
''' This class has the same ErrorCode and ErrorMessage pair as AddHearingDateResponseInfo, but under
''' a different root element name.
''' </summary>
<XmlRoot("UserProfileResponseInfo")>
Public Class UserProfileResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode As String
        Get
            Return (Me._ErrorCode)
        End Get
        Set(value As String)
            Me._ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage As String
        Get
            Return (Me._ErrorMessage)
        End Get
        Set(value As String)
            Me._ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' - THIS IS A CONSTRUCTOR.
    ''' </summary>
    Public Sub New()
        ' Both fields start as empty strings, so a response serializes both elements even when
        ' nothing else sets them. The XML serializer calls this parameterless constructor when it
        ' deserializes.
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class

''' <summary>
''' These are the attendant profile fields sent in a user profile request. Each serialized property
''' maps one field to an element of the same name.
''' </summary>
<XmlRoot("UserProfileRequestInfo")>
Public Class UserProfileRequestInfo
    Private _intAttendantID As Integer
    Private _nvAttendantName As String
    Private _nvLoginPrintID As String
    ''' <summary>
    ''' The password hash is held as whatever string the caller sends. Nothing in this class
    ''' computes, compares or checks it.
    ''' </summary>
    Private _nvPasswordHash As String
    Private _nvEmailAddress As String
    Private _nvPhoneNumberForDocuments As String
    Private _strUsedPasswordHash As String
    Private _nvLocaleID As String
    Private _nvLocalizationNames As String

    ''' <summary>
    ''' Some accessors use Me and some use the bare field name. Both forms reach the same private
    ''' field.
    ''' </summary>
    <XmlElement("nvLocalizationNames")>
    Public Property nvLocalizationNames As String
        Get
            Return (_nvLocalizationNames)
        End Get
        Set(value As String)
            _nvLocalizationNames = value
        End Set
    End Property
    ''' <summary>
    ''' The element is named intAttendantID here, while AddHearingDateRequestInfo uses
    ''' intAttendantId. XML matching is case-sensitive, so clients must use the exact casing for
    ''' each request.
    ''' </summary>
    <XmlElement("intAttendantID")>
    Public Property intAttendantID As Integer
        Get
            Return (_intAttendantID)
        End Get
        Set(value As Integer)
            _intAttendantID = value
        End Set
    End Property
    ''' <summary>
    ''' String elements that are left out deserialize as Nothing. Code that reads them must allow
    ''' for Nothing as well as an empty string.
    ''' </summary>
    <XmlElement("nvLoginPrintID")>
    Public Property nvLoginPrintID As String
        Get
            Return (Me._nvLoginPrintID)
        End Get
        Set(value As String)
            Me._nvLoginPrintID = value
        End Set
    End Property
    <XmlElement("nvAttendantName")>
    Public Property nvAttendantName As String
        Get
            Return (Me._nvAttendantName)
        End Get
        Set(value As String)
            Me._nvAttendantName = value
        End Set
    End Property
    <XmlElement("nvPasswordHash")>
    Public Property nvPasswordHash As String
        Get
            Return (Me._nvPasswordHash)
        End Get
        Set(value As String)
            Me._nvPasswordHash = value
        End Set
    End Property
    <XmlElement("nvEmailAddress")>
    Public Property nvEmailAddress As String
        Get
            Return (Me._nvEmailAddress)
        End Get
        Set(value As String)
            Me._nvEmailAddress = value
        End Set
    End Property
    <XmlElement("nvPhoneNumberForDocuments")>
    Public Property nvPhoneNumberForDocuments As String
        Get
            Return (Me._nvPhoneNumberForDocuments)
        End Get
        Set(value As String)
            Me._nvPhoneNumberForDocuments = value
        End Set
    End Property
    ''' <summary>
    ''' The locale ID and the localization names are independent strings. This class does not check
    ''' that one matches the other.
    ''' </summary>
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID As String
        Get
            Return (Me._nvLocaleID)
        End Get
        Set(value As String)
            Me._nvLocaleID = value
        End Set
    End Property
End Class
