Imports System.Xml.Serialization
''' <summary>
''' Maps to a payment-details root with three hyphenated child elements. All three values are
''' strings, so the amount and card number travel exactly as sent, with no numeric conversion.
''' </summary>
<XmlRoot("payment-details")> _
Public Class PaymentDetails
    Public Sub New()
    End Sub

    'Holds payment value.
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
    'Holds Card Number.
    Private _strCardNumber As String
    ''' <summary>
    ''' Keeping the card number as text preserves leading zeros and its full length, which a numeric
    ''' type would lose.
    ''' </summary>
    <XmlElement("card-number")> _
    Public Property CardNumber As String
        Get
            Return _strCardNumber
        End Get
        Set(ByVal Value As String)
            _strCardNumber = Value
        End Set
    End Property
    'Holds Auth Code.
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
End Class
