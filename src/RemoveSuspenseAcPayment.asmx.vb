' Exposes one SOAP web method, cl, that passes a RemoveSuspenseAcPaymentRequestInfo to a
' BO_SuspenseAccount object, runs its RemoveSuspenseAcPayment method, and returns the error code
' and message that object reports. Any exception raised by the call or while copying the result
' becomes the response's ErrorCode, taken from Err.Number, and ErrorMessage, instead of a SOAP
' fault. The request carries two integers and a string, each bound to an XML element of the same
' name.
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Data.SqlClient


''' <summary>
''' removeSuspenseAcPayment 
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to remove payment record suspense account.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class RemoveSuspenseAcPayment
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Remove payment record web service , that Receives RequestInfo class object who contains required information to remove payment record,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function cl(ByVal objRequest As RemoveSuspenseAcPaymentRequestInfo) As RemoveSuspenseAcPaymentResponseInfo

        Dim objResponse As RemoveSuspenseAcPaymentResponseInfo = New RemoveSuspenseAcPaymentResponseInfo
        ' Creation and the request hand-off at the top of the With block run before the Try, so
        ' failures there propagate to the caller rather than filling the response.
        Dim objBOReceivePaymentDetail As torriZa.BO.BO_SuspenseAccount = New torriZa.BO.BO_SuspenseAccount
        With objBOReceivePaymentDetail
            .RemoveSuspenseAcPaymentRequestInfo = objRequest
            Try
                .RemoveSuspenseAcPayment()
                ' Read after the call from the business object's own response object. The caller
                ' sees exactly those values, including Nothing if the object set none, which
                ' overrides the empty-string defaults.
                objResponse.ErrorCode = objBOReceivePaymentDetail.RemoveSuspenseAcPaymentResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOReceivePaymentDetail.RemoveSuspenseAcPaymentResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number, filled by Visual Basic from the caught exception, is an Integer
                ' stored as text in the String ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBOReceivePaymentDetail = Nothing

        Return objResponse

    End Function

End Class


''' <summary>
''' This class contains the response params for remove suspense account payment
''' </summary>
<XmlRootAttribute("RemoveSuspenseAcPaymentResponseInfo")>
Public Class RemoveSuspenseAcPaymentResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty-string defaults make an unfilled response serialize both elements as empty rather than
    ''' leaving them out.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class


''' <summary>
''' An omitted intSuspenseId or intAttendantID stays 0, and nothing in this class rejects that, so
''' the request is passed on with 0.
''' </summary>
<XmlRootAttribute("RemoveSuspenseAcPaymentRequestInfo")>
Public Class RemoveSuspenseAcPaymentRequestInfo
    Private _intAttendantID As Integer
    Private _intSuspenseId As Integer
    Private _nvLocaleID As String
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("intSuspenseId")>
    Public Property intSuspenseId() As Integer
        Get
            Return _intSuspenseId
        End Get
        Set(ByVal Value As Integer)
            _intSuspenseId = Value
        End Set
    End Property

    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property


End Class
