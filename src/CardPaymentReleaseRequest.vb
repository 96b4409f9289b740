Imports System.Xml.Serialization
''' <summary>
''' XML contract whose element names are hyphenated, such as ticket-number and auth-code, and differ
''' from the property names. Renaming a property leaves the wire format unchanged, but editing an
''' XmlElement name changes it.
''' </summary>
<XmlRoot("CardPaymentReleaseRequest")> _
Public Class CardPaymentReleaseRequest
    ''' <summary>
    ''' Explicit public parameterless constructor, which XmlSerializer needs in order to create the
    ''' object before it sets the properties.
    ''' </summary>
    Public Sub New()
    End Sub

    Private _strTicketNumber As String
    <XmlElement("ticket-number")> _
    Public Property TicketNumber As String
        Get
            Return _strTicketNumber
        End Get
        Set(ByVal Value As String)
            _strTicketNumber = Value
        End Set
    End Property

    Private _strCurrency As String
    <XmlElement("currency")> _
    Public Property Currency As String
        Get
            Return _strCurrency
        End Get
        Set(ByVal Value As String)
            _strCurrency = Value
        End Set
    End Property

    ''' <summary>
    ''' The amount is kept as text, so no decimal parsing or culture-specific separator handling
    ''' happens here. A value such as 12.50 reaches the consumer exactly as sent.
    ''' </summary>
    Private _strAmount As String
    <XmlElement("amount")> _
    Public Property Amount As String
        Get
            Return _strAmount
        End Get
        Set(ByVal Value As String)
            _strAmount = Value
        End Set
    End Property

    Private _strAuthCode As String
    <XmlElement("auth-code")> _
    Public Property AuthCode As String
        Get
            Return _strAuthCode
        End Get
        Set(ByVal Value As String)
            _strAuthCode = Value
        End Set
    End Property

    Private _strMobileNumber As String
    <XmlElement("mobile-number")> _
    Public Property MobileNumber As String
        Get
            Return _strMobileNumber
        End Get
        Set(ByVal Value As String)
            _strMobileNumber = Value
        End Set
    End Property

    Private _strEmailAddress As String
    <XmlElement("email-address")> _
    Public Property EmailAddress As String
        Get
            Return _strEmailAddress
        End Get
        Set(ByVal Value As String)
            _strEmailAddress = Value
        End Set
    End Property
End Class
