' Stand-in for the Realex RealAuth client (a card-payment service, not rebuilt): it keeps the card and
' the request as the callers build them and answers an authorisation without reaching a network. It
' declines (result code 101) unless a test's own call asked GatewayStandIn for one approval.
Namespace Global.RealexPayments.RealAuth

    Public Class CreditCard
        Public ReadOnly CardType As String, Number As String, ExpiryDate As String, CardholderName As String, Cvn As String, PresentationIndicator As Integer

        Public Sub New(ByVal cardType As String, ByVal number As String, ByVal expiryDate As String, ByVal cardholderName As String, ByVal cvn As String, ByVal presentationIndicator As Integer)
            Me.CardType = cardType : Me.Number = number : Me.ExpiryDate = expiryDate
            Me.CardholderName = cardholderName : Me.Cvn = cvn : Me.PresentationIndicator = presentationIndicator
        End Sub
    End Class

    Public Class TransactionRequest
        Private ReadOnly _merchantId As String

        Public Sub New(ByVal merchantId As String, ByVal normalPassword As String, ByVal rebatePassword As String, ByVal refundPassword As String, ByVal serverUrl As String)
            _merchantId = merchantId
        End Sub

        Public Function Authorize(ByVal account As String, ByVal orderId As String, ByVal currency As String, ByVal amount As UInteger, ByVal card As CreditCard) As TransactionResponse
            If String.IsNullOrEmpty(_merchantId) OrElse card Is Nothing Then Throw New TransactionFailedException("The transaction could not be sent: merchant or card missing.")
            If Not torriZa.GatewayStandIn.ApprovedByTest() Then Return New TransactionResponse(101, "DECLINED", Nothing, Nothing)
            Return New TransactionResponse(0, "AUTH CODE " & orderId, "A" & orderId.GetHashCode().ToString("X8"), orderId)
        End Function
    End Class

    Public Class TransactionResponse
        Public ReadOnly ResultCode As Integer, ResultMessage As String, ResultAuthCode As String, ResultPASRef As String

        Public Sub New(ByVal resultCode As Integer, ByVal resultMessage As String, ByVal resultAuthCode As String, ByVal resultPASRef As String)
            Me.ResultCode = resultCode : Me.ResultMessage = resultMessage
            Me.ResultAuthCode = resultAuthCode : Me.ResultPASRef = resultPASRef
        End Sub
    End Class

End Namespace
