Imports System.Xml.Serialization

''' <summary>
''' XmlSerializer fills each property from the child element of the same name; a missing element
''' leaves the property at its type default: Nothing for strings, 0 for integers, False for Boolean
''' and DateTime.MinValue for the date. XmlRoot only names the root when the class is serialized on
''' its own.
''' </summary>
<XmlRoot("AddNewGroupRequestInfo")> _
Public Class AddNewGroupRequestInfo
    Private _ntxtGroupName As String
    Private _intPasswordPolicy As Integer
    Private _strBitEnableValues As Boolean
    Private _dtEventDateTime As DateTime
    Private _ntxtstrOperation As String
    Private _ntxtstrMenu As String
    Private _nvLocaleID As String
    Private _intLoggedAttendantID As Integer
    Private _nvLocalizationNames As String

    <XmlElement("nvLocalizationNames")> _
    Public Property nvLocalizationNames() As String
        Get
            Return _nvLocalizationNames
        End Get
        Set(ByVal x As String)
            _nvLocalizationNames = x
        End Set
    End Property

    <XmlElement("ntxtGroupName")> _
    Public Property ntxtGroupName() As String
        Get
            Return _ntxtGroupName
        End Get
        Set(ByVal x As String)
            _ntxtGroupName = x
        End Set
    End Property

    ''' <summary>
    ''' A plain integer passed through unchanged; nothing in this class limits its range.
    ''' </summary>
    <XmlElement("intPasswordPolicy")> _
    Public Property intPasswordPolicy() As Integer
        Get
            Return _intPasswordPolicy
        End Get
        Set(ByVal x As Integer)
            _intPasswordPolicy = x
        End Set
    End Property

    ''' <summary>
    ''' Despite the prefix this is a Boolean, so the element must hold xs:boolean text (true, false,
    ''' 1 or 0); any other text makes deserialization of the request fail.
    ''' </summary>
    <XmlElement("strBitEnableValues")> _
    Public Property strBitEnableValues() As Boolean
        Get
            Return _strBitEnableValues
        End Get
        Set(ByVal x As Boolean)
            _strBitEnableValues = x
        End Set
    End Property

    ''' <summary>
    ''' Read from xs:dateTime text; when the element is omitted the value stays DateTime.MinValue
    ''' rather than becoming Nothing.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal x As DateTime)
            _dtEventDateTime = x
        End Set
    End Property

    <XmlElement("ntxtstrOperation")> _
    Public Property ntxtstrOperation() As String
        Get
            Return _ntxtstrOperation
        End Get
        Set(ByVal x As String)
            _ntxtstrOperation = x
        End Set
    End Property

    <XmlElement("ntxtstrMenu")> _
    Public Property ntxtstrMenu() As String
        Get
            Return _ntxtstrMenu
        End Get
        Set(ByVal x As String)
            _ntxtstrMenu = x
        End Set
    End Property

    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal x As String)
            _nvLocaleID = x
        End Set
    End Property

    <XmlElement("intLoggedAttendantID")> _
    Public Property intLoggedAttendantID() As Integer
        Get
            Return _intLoggedAttendantID
        End Get
        Set(ByVal x As Integer)
            _intLoggedAttendantID = x
        End Set
    End Property


    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create the object before setting
    ''' properties; keeping this one explicit keeps that true if other constructors are added.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
