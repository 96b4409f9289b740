Imports System
Imports System.Xml.Serialization

<XmlRoot("GetPermitByRegRequest")> _
Public Class GetPermitByRegRequest
#Region "Declarations"
    Private _reg As String
    Private _countryID As Integer
    Private _categoryID As Integer
    Private _typeID As Integer
    Private _localeID As String
#End Region
#Region "Properties"
    ''' <summary>
    ''' 1. Permit Plate Number.
    ''' 2. This value should be ALL UPPER CASE without lowercase and space characters.
    ''' </summary>
    <XmlElement("Reg")> _
    Public Property Reg() As String
        Get
            Return _reg
        End Get
        Set(ByVal value As String)
            _reg = value
        End Set
    End Property

    ''' <summary>
    ''' 1. Currently predefined permit types are 1 and 2.
    ''' 2. Permit Type 1 is Taxi and Limousine classes.
    ''' </summary>
    <XmlElement("countryID")> _
    Public Property CountryID() As Integer
        Get
            Return _countryID
        End Get
        Set(ByVal value As Integer)
            _countryID = value
        End Set
    End Property

    ''' <summary>
    ''' 1. Currently 1 and 2.
    ''' </summary>
    <XmlElement("categoryID")> _
    Public Property CategoryID() As Integer
        Get
            Return _categoryID
        End Get
        Set(ByVal value As Integer)
            _categoryID = value
        End Set
    End Property

    ''' <summary>
    ''' 1. Currently 1, 2 and 3
    ''' 2. Type 1 is taxi, Type 2 is limousine, Type 3 is Road construction license.
    ''' </summary>
    <XmlElement("typeID")> _
    Public Property TypeID() As Integer
        Get
            Return _typeID
        End Get
        Set(ByVal value As Integer)
            _typeID = value
        End Set
    End Property

    ''' <summary>
    ''' OPTIONAL – An integer index between 1 to N, and responses are returned in that language.
    ''' </summary>
    <XmlElement("localeID")> _
    Public Property LocaleID() As String
        Get
            Return _localeID
        End Get
        Set(ByVal value As String)
            _localeID = value
        End Set
    End Property
#End Region
End Class
