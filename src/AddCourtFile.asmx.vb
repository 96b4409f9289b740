Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Exposes a single SOAP method that forwards court file requests to BO_CourtDate and reports
''' failures inside the response object instead of letting them reach the caller as a fault.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.permits.example/", Description:="This web service contains the function to Add Court File.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class AddCourtFile
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Forces the request into "insert-update" mode, passes it to BO_CourtDate, and returns the
    ''' response object that business call builds. A null request fails at the Operation assignment,
    ''' which sits before the Try, so it is not turned into an error response.
    ''' </summary>
    <WebMethod(Description:="Web service used to Add Court File , that Receives RequestInfo class object who contains required information to Add Court File,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function AddCourtFile(ByVal objRequest As AddCourtFileRequestInfo) As AddCourtFileResponseInfo
        Dim objResponse As New AddCourtFileResponseInfo
        Dim _objAddUploadCourtFile As New BO_CourtDate
        ' Any Operation value the client sent is overwritten here, so callers cannot choose
        ' another mode through this method.
        objRequest.Operation = "insert-update"
        _objAddUploadCourtFile.AddCourtFileRequestInfo = objRequest
        Try

            ' The business object's response replaces the preallocated one, so on success the
            ' client sees the ErrorCode and ErrorMessage that BO_CourtDate set.
            objResponse = _objAddUploadCourtFile.AddcourtFile()

        Catch objException As Exception
            ' On failure the preallocated response is still the instance returned. Err.Number,
            ' which Visual Basic fills from the caught exception, is stored as text in ErrorCode.
            objResponse.ErrorCode = Err.Number
            objResponse.ErrorMessage = objException.Message

        End Try
        _objAddUploadCourtFile = Nothing
        Return objResponse
    End Function
End Class

''' <summary>
''' Error result for AddCourtFile, serialized under the root element AddCourtFileResponseInfo.
''' </summary>
<XmlRoot("AddCourtFileResponseInfo")> Public Class AddCourtFileResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Starts both fields as empty strings so an untouched response still serializes ErrorCode and
    ''' ErrorMessage elements; XmlSerializer leaves out string elements whose value is Nothing.
    ''' </summary>
    Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' Request payload for AddCourtFile. Each property maps to an XML element with the same name, while
''' bi_FileData is a public field serialized under its field name.
''' </summary>
<XmlRoot("AddCourtFileRequestInfo")> Public Class AddCourtFileRequestInfo
    Private _intTicketID As Integer
    ''' <summary>
    ''' New Date? holds no value, so the hearing date stays empty until the client supplies one.
    ''' </summary>
    Private _dt_CaseHearingDate As Date? = New Date?
    Private _Operation As String
    ''' <summary>
    ''' File name and ticket count start as an empty string and 0, so omitted elements read as those
    ''' values rather than Nothing.
    ''' </summary>
    Private _nv_FileName As String = ""
    Private _int_TicketCount As Integer = 0
    ''' <summary>
    ''' Raw file bytes; XmlSerializer carries a Byte array as base64 text in the message.
    ''' </summary>
    Public bi_FileData() As Byte
    Private _intAttendantID As Integer
    Private _intMenuID As Integer
    Private _intStageId As Integer
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _intEZoneId As Integer

    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <XmlElement("intMenuID")>
    Public Property intMenuID() As Integer
        Get
            Return _intMenuID
        End Get
        Set(ByVal value As Integer)
            _intMenuID = value
        End Set
    End Property
    <XmlElement("intStageId")>
    Public Property intStageId() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property

    <XmlElement("intEventTypeID")>
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    <XmlElement("intEventDescID")>
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property
    <XmlElement("intEZoneId")>
    Public Property intEZoneId() As Integer
        Get
            Return _intEZoneId
        End Get
        Set(ByVal value As Integer)
            _intEZoneId = value
        End Set
    End Property

    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    <XmlElement("dt_CaseHearingDate")>
    Public Property dt_CaseHearingDate() As Date?
        Get
            Return _dt_CaseHearingDate
        End Get
        Set(ByVal value As Date?)
            _dt_CaseHearingDate = value
        End Set
    End Property


    ''' <summary>
    ''' Whatever value arrives here is replaced with "insert-update" by the AddCourtFile web method
    ''' before the request reaches the business object.
    ''' </summary>
    <XmlElement("Operation")>
    Public Property Operation() As String
        Get
            Return _Operation
        End Get
        Set(ByVal value As String)
            _Operation = value
        End Set
    End Property

    <XmlElement("nv_FileName")>
    Public Property nv_FileName() As String
        Get
            Return _nv_FileName
        End Get
        Set(ByVal value As String)
            _nv_FileName = value
        End Set
    End Property

    <XmlElement("int_TicketCount")>
    Public Property int_TicketCount() As Integer
        Get
            Return _int_TicketCount
        End Get
        Set(ByVal value As Integer)
            _int_TicketCount = value
        End Set
    End Property
End Class
