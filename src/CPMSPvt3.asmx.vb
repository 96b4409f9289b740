Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Xml.Serialization
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://torriza.example/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class CPMSPvt3
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Client for CPMStoADPWebService, created with each service instance; ASMX builds a new
    ''' service instance per request, so every call, including ones that never pay, constructs one.
    ''' </summary>
    Dim CPMStoADPWebServiceObjRef As New CPMStoADPWebService()

    ''' <summary>
    ''' Returns whatever GetPVTByTicketRegNumber builds from the request; the Using block disposes
    ''' the BO_Ticket whether or not that call throws.
    ''' </summary>
    <WebMethod()> _
    Public Function SearchTicket(objRequest As SearchTicketRequest) As SearchTicketResponse
        Dim objResponse As New SearchTicketResponse
        Using objBO = New BO_Ticket
            Try

                ' If the call throws, this assignment never completes, so the Catch fills in the
                ' blank response created above rather than a partial one.
                objResponse = objBO.GetPVTByTicketRegNumber(objRequest)

            Catch ex As Exception

                With objResponse

                    ' valid is text, not a Boolean: the error path sets the literal "FALSE" and
                    ' passes the exception message through unchanged.
                    .valid = "FALSE"
                    .message = ex.Message

                End With
            End Try
        End Using
        Return objResponse

    End Function

    ''' <summary>
    ''' Maps the caller's payment onto a PayCPMSTicket request and maps the reply back. There is no
    ''' Try here, so an exception from the remote call reaches the client as a SOAP fault instead of
    ''' a coded response.
    ''' </summary>
    <WebMethod()> _
    Public Function PayTicket(objRequest As PayTicketRequestInfo) As PayTicketResponse

        Dim request As New PayCPMSTicketRequest
        Dim response As New PayCPMSTicketResponse
        Dim objMyResponse As PayTicketResponse

        With request
            ' PaidAmount and PaymentDate pass through as typed values; only TicketNumber and
            ' ReceiptNumber are strings.
            .PaidAmount = objRequest.PaidAmount
            .PaymentDate = objRequest.PaymentDate
            ' The payment identifier is fixed to "realex" for every call; the request class has no
            ' field for it.
            .PaymentIdentifier = "realex"
            .ReceiptNumber = objRequest.ReceiptNumber
            .TicketNumber = objRequest.TicketNumber
        End With

        response = CPMStoADPWebServiceObjRef.PayCPMSTicket(request)

        objMyResponse = New PayTicketResponse()
        With objMyResponse
            ' ResponseCode is copied into PayTicketResponse, which stores it as text and converts
            ' it back with CInt on read.
            .ResponseCode = response.ResponseCode
            .ResponseLevel = response.ResponseLevel
            .ResponseMessage = response.ResponseMessage
            ' IssuedDate comes only from the remote reply; the request's PaymentDate is not echoed
            ' back.
            .IssuedDate = response.IssuedDate
        End With

        Return objMyResponse

    End Function
    ''' <summary>
    ''' Three outcomes: a response carrying merchant details; Nothing when the ticket number
    ''' resolves to no positive id or the payment lookup returns False; and an error response with
    ''' code 2 when anything throws.
    ''' </summary>
    <WebMethod()>
    Public Function GetRealexConfig(objRequest As GetRealexConfigRequest) As GetRealexConfigResponse

        Dim response As GetRealexConfigResponse = Nothing

        Using objBO As New BO_Ticket()
            Try
                'get Ticket ID
                Dim ticketID = objBO.GetTicketIDByTicketNumber(objRequest.ticketnumber)
                ' Only a positive id goes on to the payment lookup; 0 or less leaves response as
                ' Nothing.
                If ticketID > 0 Then
                    ' The three merchant values are read from objBO only after this call, and only
                    ' when it returns True.
                    If objBO.getPaymentInformationByProcessorNameV2(ticketID) Then
                        ' ResponseCode, ResponseLevel and ResponseMessage stay unset on success,
                        ' so the ResponseCode getter converts the Nothing backing string to 0.
                        response = New GetRealexConfigResponse()
                        response.MerchantID = objBO.MerchantID
                        response.AccountLogon = objBO.AccountLogon
                        response.SharedSecret = objBO.SharedSecret
                    End If
                End If

            Catch ex As Exception
                response = New GetRealexConfigResponse()
                With response

                    ' Stored as the string "2" in the backing field and read back as the Integer
                    ' 2.
                    .ResponseCode = 2
                    .ResponseLevel = "ERROR"
                    .ResponseMessage = "INTERNAL ERRROR"

                End With
            End Try
        End Using

        Return response

    End Function
    ''' <summary>
    ''' Same shape as SearchTicket: getPhotographs builds the whole response, and on an exception
    ''' the blank response created above gets code "002" and level ERROR.
    ''' </summary>
    <WebMethod()> _
    Public Function GetPhotograph(objRequest As GetPhotographRequest) As GetPhotographResponse
        Dim response As New GetPhotographResponse
        Using objbo As New BO_Ticket()
            Try

                response = objbo.getPhotographs(objRequest)

            Catch ex As Exception
                With response

                    ' ResponseCode is a String in GetPhotographResponse, so "002" keeps its
                    ' leading zeros, unlike the Integer code 2 in GetRealexConfig.
                    .ResponseCode = "002"
                    .ResponseLevel = "ERROR"
                    .ResponseMessage = "INTERNAL ERRROR"

                End With
            End Try
        End Using

        Return response
    End Function
End Class

''' <summary>
''' Reference Class, to recieve the request.
''' </summary>
<XmlRoot("SearchTicketRequest")> _
Public Class SearchTicketRequest

#Region "  Variables & Properties  "

    ' Private members should be lower case, while
    ' public variables should be uppercases (not required but this way we can keep track easly that what's private and what is public)
    Private _carregistration As String
    Private _ticketnumber As String

    ''' <summary>
    ''' With no XmlElement attributes, XmlSerializer uses the property names, carregistration and
    ''' ticketnumber, as the element names.
    ''' </summary>
    Public Property carregistration() As String
        Get
            Return _carregistration
        End Get
        Set(ByVal Value As String)
            _carregistration = Value
        End Set
    End Property
    Public Property ticketnumber() As String
        Get
            Return _ticketnumber
        End Get
        Set(ByVal Value As String)
            _ticketnumber = Value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Reference Class, to send the Response.
''' </summary>
<XmlRoot("SearchTicketResponse")> _
Public Class SearchTicketResponse

#Region "  Variables & Properties  "

    ' Private members should be lower case, while
    ' public variables should be uppercases (not required but this way we can keep track easly that what's private and what is public)
    Private _carregistration As String
    Private _ticketnumber As String
    Private _currency As String
    ''' <summary>
    ''' amount is carried as text, not a number, so no rounding or culture formatting happens in
    ''' this class.
    ''' </summary>
    Private _amount As String
    Private _location As String
    ''' <summary>
    ''' Date is a value type: when never set, as on the SearchTicket error path, it holds
    ''' DateTime.MinValue and is still serialized.
    ''' </summary>
    Private _dateandtime As Date
    Private _offencedesc As String
    Private _account As String
    Private _latitude As String
    Private _longitude As String
    ''' <summary>
    ''' Set to "FALSE" by SearchTicket on error; any other value comes from GetPVTByTicketRegNumber.
    ''' </summary>
    Private _valid As String
    Private _message As String

    Public Property carregistration() As String
        Get
            Return _carregistration
        End Get
        Set(ByVal Value As String)
            _carregistration = Value
        End Set
    End Property

    Public Property ticketnumber() As String
        Get
            Return _ticketnumber
        End Get
        Set(ByVal Value As String)
            _ticketnumber = Value
        End Set
    End Property
    Public Property currency() As String
        Get
            Return _currency
        End Get
        Set(ByVal Value As String)
            _currency = Value
        End Set
    End Property
    Public Property amount() As String
        Get
            Return _amount
        End Get
        Set(ByVal Value As String)
            _amount = Value
        End Set
    End Property
    Public Property location() As String
        Get
            Return _location
        End Get
        Set(ByVal Value As String)
            _location = Value
        End Set
    End Property
    Public Property dateandtime() As Date
        Get
            Return _dateandtime
        End Get
        Set(ByVal Value As Date)
            _dateandtime = Value
        End Set
    End Property
    Public Property offencedesc() As String
        Get
            Return _offencedesc
        End Get
        Set(ByVal Value As String)
            _offencedesc = Value
        End Set
    End Property
    Public Property account() As String
        Get
            Return _account
        End Get
        Set(ByVal Value As String)
            _account = Value
        End Set
    End Property
    Public Property latitude() As String
        Get
            Return _latitude
        End Get
        Set(ByVal Value As String)
            _latitude = Value
        End Set
    End Property
    Public Property longitude() As String
        Get
            Return _longitude
        End Get
        Set(ByVal Value As String)
            _longitude = Value
        End Set
    End Property
    Public Property valid() As String
        Get
            Return _valid
        End Get
        Set(ByVal Value As String)
            _valid = Value
        End Set
    End Property
    Public Property message() As String
        Get
            Return _message
        End Get
        Set(ByVal Value As String)
            _message = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' XmlElement names are camelCase and can differ from the property names, e.g. the element
''' paymentDateTime fills PaymentDate.
''' </summary>
<XmlRoot("PayTicketRequestInfo")> _
Public Class PayTicketRequestInfo

    Private _ticketNumber As String
    ''' <summary>
    ''' A Double, copied straight into PayCPMSTicketRequest.PaidAmount by PayTicket.
    ''' </summary>
    Private _paidAmount As Double
    Private _paymentDateTime As Date
    Private _receiptNumber As String

    <XmlElement("ticketNumber")> _
    Public Property TicketNumber() As String
        Get
            Return _ticketNumber
        End Get
        Set(value As String)
            _ticketNumber = value
        End Set
    End Property

    <XmlElement("paidAmount")> _
    Public Property PaidAmount() As Double
        Get
            Return _paidAmount
        End Get
        Set(value As Double)
            _paidAmount = value
        End Set
    End Property

    <XmlElement("paymentDateTime")> _
    Public Property PaymentDate() As Date
        Get
            Return _paymentDateTime
        End Get
        Set(value As Date)
            _paymentDateTime = value
        End Set
    End Property

    <XmlElement("receiptNumber")> _
    Public Property ReceiptNumber() As String
        Get
            Return _receiptNumber
        End Get
        Set(value As String)
            _receiptNumber = value
        End Set
    End Property
End Class

<XmlRoot("PayTicketResponse")> _
Public Class PayTicketResponse

    ''' <summary>
    ''' The code is kept as a string but exposed as an Integer: the setter turns 3 into "3" and the
    ''' getter's CInt turns it back; when never set, CInt(Nothing) gives 0.
    ''' </summary>
    Private _intResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String
    Private _strIssuedDate As Date

    <XmlElement("response_code")> _
    Public Property ResponseCode() As Integer
        Get
            Return CInt(_intResponseCode)
        End Get
        Set(value As Integer)
            _intResponseCode = value
        End Set
    End Property

    <XmlElement("response_level")> _
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(value As String)
            _strResponseLevel = value
        End Set
    End Property

    <XmlElement("response_message")> _
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(value As String)
            _strResponseMessage = value
        End Set
    End Property

    <XmlElement("issued_date")> _
    Public Property IssuedDate() As Date
        Get
            Return _strIssuedDate
        End Get
        Set(value As Date)
            _strIssuedDate = value
        End Set
    End Property

    ''' <summary>
    ''' A public parameterless constructor is required for XmlSerializer to create the object.
    ''' </summary>
    Public Sub New()

    End Sub
End Class

<XmlRoot("GetRealexConfigRequest")> _
Public Class GetRealexConfigRequest

    ' Private members should be lower case, while
    ' public variables should be uppercases (not required but this way we can keep track easly that what's private and what is public)
    Private _ticketnumber As String

    ''' <summary>
    ''' GetRealexConfig reads this value to look up the ticket id; it is the only input that call
    ''' uses.
    ''' </summary>
    <XmlElement("ticketnumber")> _
    Public Property ticketnumber() As String
        Get
            Return _ticketnumber
        End Get
        Set(ByVal Value As String)
            _ticketnumber = Value
        End Set
    End Property

End Class

<XmlRoot("GetRealexConfigResponse")> _
Public Class GetRealexConfigResponse

    ''' <summary>
    ''' Same string-backed Integer pattern as PayTicketResponse; on the success path of
    ''' GetRealexConfig it is never set and reads as 0.
    ''' </summary>
    Private _intResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String
    Private _strMerchantID As String
    Private _strAccountLogon As String
    Private _strSharedSecret As String

    <XmlElement("response_code")> _
    Public Property ResponseCode() As Integer
        Get
            Return CInt(_intResponseCode)
        End Get
        Set(value As Integer)
            _intResponseCode = value
        End Set
    End Property

    <XmlElement("response_level")> _
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(value As String)
            _strResponseLevel = value
        End Set
    End Property

    <XmlElement("response_message")> _
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(value As String)
            _strResponseMessage = value
        End Set
    End Property

    <XmlElement("merchant_id")> _
    Public Property MerchantID() As String
        Get
            Return _strMerchantID
        End Get
        Set(value As String)
            _strMerchantID = value
        End Set
    End Property

    <XmlElement("account_logon")> _
    Public Property AccountLogon() As String
        Get
            Return _strAccountLogon
        End Get
        Set(value As String)
            _strAccountLogon = value
        End Set
    End Property

    ''' <summary>
    ''' Carries the value read from BO_Ticket.SharedSecret to the caller unchanged.
    ''' </summary>
    <XmlElement("shared_secret")> _
    Public Property SharedSecret() As String
        Get
            Return _strSharedSecret
        End Get
        Set(value As String)
            _strSharedSecret = value
        End Set
    End Property

End Class
<XmlRoot("GetPhotographRequest")> _
Public Class GetPhotographRequest

#Region "  Variables & Properties  "

    ' Private members should be lower case, while
    ' public variables should be uppercases (not required but this way we can keep track easly that what's private and what is public)

    Private _ticketnumber As String


    ''' <summary>
    ''' GetPhotograph passes the whole request object to getPhotographs, so this is the only field
    ''' it can draw on.
    ''' </summary>
    Public Property ticketnumber() As String
        Get
            Return _ticketnumber
        End Get
        Set(ByVal Value As String)
            _ticketnumber = Value
        End Set
    End Property

#End Region

End Class
<XmlRoot("GetPhotographResponse")> _
Public Class GetPhotographResponse


    ''' <summary>
    ''' Unlike the other response classes here, the code is exposed as a String, so it goes out
    ''' exactly as assigned, e.g. "002".
    ''' </summary>
    Private _intResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String
    Private _ticketnumber As String
    ''' <summary>
    ''' The list starts empty, so a response built here has a Photos collection even when
    ''' getPhotographs fails; assigning Nothing through the setter removes it.
    ''' </summary>
    Private _Photos As New List(Of Photo)

    Public Property ResponseCode() As String
        Get
            Return _intResponseCode
        End Get
        Set(ByVal Value As String)
            _intResponseCode = Value
        End Set
    End Property
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal Value As String)
            _strResponseLevel = Value
        End Set
    End Property
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal Value As String)
            _strResponseMessage = Value
        End Set
    End Property
    Public Property ticketnumber() As String
        Get
            Return _ticketnumber
        End Get
        Set(ByVal Value As String)
            _ticketnumber = Value
        End Set
    End Property
    Public Property Photos() As List(Of Photo)
        Get
            Return _Photos
        End Get
        Set(ByVal value As List(Of Photo))
            _Photos = value
        End Set
    End Property
End Class
''' <summary>
''' Inside GetPhotographResponse.Photos each item is written as a Photo element, named after the
''' type; this XmlRoot applies when a Photo is serialized on its own.
''' </summary>
<XmlRoot("Photo")>
Public Class Photo
    Private _ImageName As String
    ''' <summary>
    ''' The image is held as a string, exactly as getPhotographs supplies it; no conversion happens
    ''' in this class.
    ''' </summary>
    Private _Image As String
    Public Property ImageName() As String
        Get
            Return _ImageName
        End Get
        Set(ByVal Value As String)
            _ImageName = Value
        End Set
    End Property

    Public Property Image() As String
        Get
            Return _Image
        End Get
        Set(ByVal Value As String)
            _Image = Value
        End Set
    End Property
End Class
