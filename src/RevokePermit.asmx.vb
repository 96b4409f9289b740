Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' This namespace URI differs in letter case from the other services here. XML namespaces compare
''' case-sensitively, so proxies and SOAP messages must use exactly this form.
''' </summary>
<WebService(Namespace:="http://www.torriza.com/", Description:="This web service contains the function to Revoke Permit.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class RevokePermit
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Follows the same pattern using BO_Permit. The request goes in through revokeRequestInfo,
    ''' RevokePermit runs without arguments, and the error fields are copied from
    ''' revokeResponseInfo. Any exception, including a Nothing revokeResponseInfo, is reported
    ''' through ErrorCode and ErrorMessage.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to revoke permit,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function Revoke(ByVal objRequest As RevokePermitRequestInfo) As RevokePermitResponseInfo
        Dim objResponse As New RevokePermitResponseInfo
        Dim objPermit As New BO_Permit
        With objPermit
            ' Must be assigned before RevokePermit is called, because that method has no other way
            ' to receive the request.
            .revokeRequestInfo = objRequest
            Try
                .RevokePermit()
                objResponse.ErrorCode = objPermit.revokeResponseInfo.ErrorCode
                objResponse.ErrorMessage = objPermit.revokeResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The VB Err object reflects the caught exception, and its numeric Number is
                ' converted to text for the String field.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objPermit = Nothing
        Revoke = objResponse
    End Function
End Class

''' <summary>
''' Response contract; both elements are strings so they can carry the business layer's code or the
''' Catch block's error number.
''' </summary>
<XmlRoot("RevokePermitResponseInfo")> _
Public Class RevokePermitResponseInfo

    Private _ErrorCode As String
    <XmlElementAttribute("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElementAttribute("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Starting with empty strings means XmlSerializer always emits both elements, even if neither
    ''' the Try path nor the Catch path assigns them.
    ''' </summary>
    Public Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' Request contract. Its constructor sets nothing, so absent elements keep their defaults: 0,
''' False, Nothing or DateTime.MinValue.
''' </summary>
<XmlRoot("RevokePermitRequestInfo")> _
Public Class RevokePermitRequestInfo


    Private _nvStatus As String
    <XmlElementAttribute("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property

    Private _nvDesc As String
    <XmlElementAttribute("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
        End Set
    End Property

    Private _intEventTypeID As Integer
    <XmlElementAttribute("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    Private _intEventDescID As Integer
    <XmlElementAttribute("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property

    ''' <summary>
    ''' intNewStageID and intStageID are carried as independent values, and this class does not
    ''' relate or check one against the other.
    ''' </summary>
    Private _intNewStageID As Integer
    <XmlElementAttribute("intNewStageID")> _
    Public Property intNewStageID() As Integer
        Get
            Return _intNewStageID
        End Get
        Set(ByVal value As Integer)
            _intNewStageID = value
        End Set
    End Property

    ''' <summary>
    ''' Read as xs:boolean, so only true, false, 1 or 0 deserialize. Other text fails before the web
    ''' method runs.
    ''' </summary>
    Private _boolIsSaveStage As Boolean
    <XmlElementAttribute("boolIsSaveStage")> _
    Public Property boolIsSaveStage() As Boolean
        Get
            Return _boolIsSaveStage
        End Get
        Set(ByVal value As Boolean)
            _boolIsSaveStage = value
        End Set
    End Property

    Private _intPermitID As Integer
    <XmlElementAttribute("intPermitID")> _
    Public Property intPermitID() As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal value As Integer)
            _intPermitID = value
        End Set
    End Property
    Private _intAttendantID As Integer
    <XmlElementAttribute("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    ''' <summary>
    ''' The element name is intrevokeReason with a lowercase r, and it must match exactly because
    ''' XML names are case-sensitive.
    ''' </summary>
    Private _intrevokeReason As Integer
    <XmlElementAttribute("intrevokeReason")> _
    Public Property intrevokeReason() As Integer
        Get
            Return _intrevokeReason
        End Get
        Set(ByVal value As Integer)
            _intrevokeReason = value
        End Set
    End Property
    Private _strAddNote As String
    <XmlElementAttribute("strAddNote")> _
    Public Property strAddNote() As String
        Get
            Return _strAddNote
        End Get
        Set(ByVal value As String)
            _strAddNote = value
        End Set
    End Property
    Private _dtEventDateTime As DateTime
    <XmlElementAttribute("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property
    Private _intStageID As Integer
    <XmlElementAttribute("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property
    Private _nvLocaleID As String
    <XmlElementAttribute("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property
    ''' <summary>
    ''' This public parameterless constructor is required for XmlSerializer to create the request.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
