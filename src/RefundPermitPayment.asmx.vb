Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Exposes one SOAP method that runs a permit payment refund through BO_Permit.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.permits.example/", Description:="This web service contains the functions to perform the Refund Permit Payment action.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class RefundPermitPayment
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' The Using block sits inside the Try, so BO_Permit is disposed before the Catch runs when the
    ''' refund throws. On success only the error code and message from the business object's own
    ''' response are copied out.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Refund Permit Payment action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function RefundPermitPayment(ByVal objRequest As RefundPermitPaymentRequestInfo) As RefundPermitPaymentResponseInfo

        Dim objResponse As New RefundPermitPaymentResponseInfo
        Try
            Using _objPermit As New BO_Permit
                _objPermit.RefundPaymentPermitRequestInfo = objRequest
                _objPermit.RefundPermitPayment()
                objResponse.ErrorCode = _objPermit.RefundPaymentPermitResponseInfo.ErrorCode
                objResponse.ErrorMessage = _objPermit.RefundPaymentPermitResponseInfo.ErrorMessage
            End Using
        Catch objException As Exception
            ' Err.Number, filled by Visual Basic from the caught exception, is stored as text.
            objResponse.ErrorCode = Err.Number
            objResponse.ErrorMessage = objException.Message
        End Try
        Return objResponse
    End Function

End Class
