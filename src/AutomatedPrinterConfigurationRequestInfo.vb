''' <summary>
''' Holds one automated printer configuration request for XML serialization. XmlRoot names the
''' document element AutomatedPrinterConfiguration, and each property writes its private field as an
''' element named after the property, with no checks on the values.
''' </summary>
<System.Xml.Serialization.XmlRoot("AutomatedPrinterConfiguration")>
Public Class AutomatedPrinterConfigurationRequestInfo

    Private _intOrganisationID As Integer
    Private _strUpdatedXML As String
    Private _OperationName As String
    Private _nvLocaleID As String
    <System.Xml.Serialization.XmlElement("intOrganisationID")>
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationID = Value
        End Set
    End Property

    ''' <summary>
    ''' strUpdatedXML is a plain string, so XmlSerializer writes any markup in it as escaped text
    ''' inside the element rather than as nested elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("strUpdatedXML")>
    Public Property strUpdatedXML() As String
        Get
            Return _strUpdatedXML
        End Get
        Set(ByVal Value As String)
            _strUpdatedXML = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("OperationName")>
    Public Property OperationName() As String
        Get
            Return _OperationName
        End Get
        Set(ByVal Value As String)
            _OperationName = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
End Class
