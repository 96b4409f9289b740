Imports System.Xml.Serialization

<XmlRoot("PaymentAcknowledgementResponse")> _
Public Class PaymentAcknowledgementResponse
    ''' <summary>
    ''' The public parameterless constructor lets XmlSerializer create the object. paid-status is
    ''' its only element and is carried as plain text.
    ''' </summary>
    Public Sub New()
    End Sub

    Private _flgPaidStatus As String
    <XmlElement("paid-status")> _
    Public Property PaidStatus As String
        Get
            Return _flgPaidStatus
        End Get
        Set(ByVal Value As String)
            _flgPaidStatus = Value
        End Set
    End Property
End Class
