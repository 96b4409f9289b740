Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' Exposes one SOAP operation that passes an EditViewPermitRequestInfo to the business-layer
''' BO_Permit object and returns its outcome as an EditViewPermitResponseInfo. The request is
''' attached to a new BO_Permit and EditViewPermit is run. On success, the BO's own response object
''' is returned as it stands. On an exception, a fresh response carries an error code and message
''' instead. The request class holds permit, vehicle, contact and workflow values in
''' XML-serializable properties, and four of its dates are kept as nullable fields behind
''' non-nullable properties.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to edit existing Permit.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class EditViewPermit
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Unlike ConfigurableAssign, this method returns the BO's response instance itself rather than
    ''' copying fields. Whatever BO_Permit leaves on that property is what the caller receives.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to edit existing Permit,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function EditViewPermit(ByVal objRequest As EditViewPermitRequestInfo) As EditViewPermitResponseInfo
        ' This instance is returned only when the Try below throws; on success it is replaced by
        ' the BO's object.
        Dim objEditViewPermitResponseInfo As New EditViewPermitResponseInfo
        Dim objBO_Permit As New torriZa.BO.BO_Permit
        With objBO_Permit
            .EditViewPermitRequestInfo = objRequest
            Try
                .EditViewPermit()
                ' If BO_Permit's EditViewPermitResponseInfo is Nothing, no exception occurs here,
                ' and Nothing is returned to the caller.
                objEditViewPermitResponseInfo = .EditViewPermitResponseInfo
            Catch ex As Exception
                ' Err is filled from the caught exception in a Visual Basic Catch, so this code
                ' reflects that exception. Both fields start as "" and are overwritten here.
                objEditViewPermitResponseInfo.ErrorCode = CStr(Err.Number)
                objEditViewPermitResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Permit = Nothing
        Return objEditViewPermitResponseInfo
    End Function

End Class

#Region "Response when Editing Permit"
''' <summary>
''' Outcome of EditViewPermit. Both fields start as "", so a response never given an error reads as
''' empty strings and serializes as empty elements rather than being omitted.
''' </summary>
<XmlRoot("EditViewPermitResponseInfo")>
Public Class EditViewPermitResponseInfo

    Private _ErrorCode As String = ""
    Private _ErrorMessage As String = ""
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
#End Region '--- Response info when editing Permit.


#Region "Request when Editing Permit"
<XmlRoot("EditViewPermitRequestInfo")>
Public Class EditViewPermitRequestInfo

    Private _intAttendantID As Integer
    Private _strPermitNumber As String
    Private _strReg As String
    Private _intPermitTypeId As Integer
    Private _intPermitZoneId As Integer
    Private _strMake As String
    Private _strModel As String
    Private _strColour As String
    Private _strVehicleType As String
    ''' <summary>
    ''' _dtIssueDate, _dtValidUntil, _dtTaxExpiry and _dtDOA are nullable, but their properties are
    ''' plain Date. The getters return DateTime.MinValue when nothing was set. The setters always
    ''' store a value, so once a field is assigned through its property it cannot go back to
    ''' Nothing.
    ''' </summary>
    Private _dtIssueDate As Date?
    Private _dtValidUntil As Date?
    Private _dtTaxExpiry As Date?
    Private _dtDOA As Date?
    ''' <summary>
    ''' _dtDateandTimeIssued is a plain Date and so cannot tell an unsent value from a real one; a
    ''' missing element reads as DateTime.MinValue, the same as the nullable dates report.
    ''' </summary>
    Private _dtDateandTimeIssued As Date
    Private _strContactName As String
    Private _strContactAddr1 As String
    Private _strContactAddr2 As String
    Private _strContactAddr3 As String
    Private _strContactAddr4 As String
    Private _strContactAddr5 As String
    Private _strContactPostCode As String
    Private _strContactPhone As String
    Private _strContactCountry As String
    Private _strTaxNumber As String
    Private _strReceiptNumber As String
    Private _strNotes As String
    ''' <summary>
    ''' Value-type members such as this flag and the count below default to False and 0 when their
    ''' elements are missing, so absence and an explicit False or 0 look the same.
    ''' </summary>
    Private _bitOverrideAddressQuota As Boolean
    Private _intAddressMatchCount As Integer
    Private _strDocumentList As String
    Private _strEventNotes As String
    Private _intPermitID As Integer
    Private _intUserAssignedTo As Integer
    Private _intNewStageId As Integer

    <XmlElement("intUserAssignedTo")>
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(Value As Integer)
            _intUserAssignedTo = Value
        End Set
    End Property
    ''' <summary>
    ''' Like the other Integer IDs here, intPermitID reads 0 when its element is missing, and
    ''' nothing in this class rejects that.
    ''' </summary>
    <XmlElement("intPermitID")>
    Public Property intPermitID() As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal Value As Integer)
            _intPermitID = Value
        End Set
    End Property
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    <XmlElement("strPermitNumber")>
    Public Property strPermitNumber() As String
        Get
            Return _strPermitNumber
        End Get
        Set(ByVal Value As String)
            _strPermitNumber = Value
        End Set
    End Property
    <XmlElement("strReg")>
    Public Property strReg() As String
        Get
            Return _strReg
        End Get
        Set(ByVal Value As String)
            _strReg = Value
        End Set
    End Property
    <XmlElement("intPermitTypeId")>
    Public Property intPermitTypeId() As Integer
        Get
            Return _intPermitTypeId
        End Get
        Set(ByVal Value As Integer)
            _intPermitTypeId = Value
        End Set
    End Property
    <XmlElement("intPermitZoneId")>
    Public Property intPermitZoneId() As Integer
        Get
            Return _intPermitZoneId
        End Get
        Set(ByVal Value As Integer)
            _intPermitZoneId = Value
        End Set
    End Property
    <XmlElement("strMake")>
    Public Property strMake() As String
        Get
            Return _strMake
        End Get
        Set(ByVal Value As String)
            _strMake = Value
        End Set
    End Property
    <XmlElement("strModel")>
    Public Property strModel() As String
        Get
            Return _strModel
        End Get
        Set(ByVal Value As String)
            _strModel = Value
        End Set
    End Property
    <XmlElement("strColour")>
    Public Property strColour() As String
        Get
            Return _strColour
        End Get
        Set(ByVal Value As String)
            _strColour = Value
        End Set
    End Property
    <XmlElement("strVehicleType")>
    Public Property strVehicleType() As String
        Get
            Return _strVehicleType
        End Get
        Set(ByVal Value As String)
            _strVehicleType = Value
        End Set
    End Property
    ''' <summary>
    ''' A request with no dtIssueDate element never calls the setter, so _dtIssueDate stays Nothing
    ''' and this getter returns DateTime.MinValue; a sent date is stored and returned unchanged.
    ''' </summary>
    <XmlElement("dtIssueDate")>
    Public Property dtIssueDate() As Date
        Get
            Return _dtIssueDate.GetValueOrDefault()
        End Get
        Set(ByVal Value As Date)
            ' Assigning a Date wraps it in the nullable, so HasValue becomes True even when the
            ' value is DateTime.MinValue itself.
            _dtIssueDate = Value
        End Set
    End Property
    <XmlElement("dtValidUntil")>
    Public Property dtValidUntil() As Date
        Get
            Return _dtValidUntil.GetValueOrDefault()
        End Get
        Set(ByVal Value As Date)
            _dtValidUntil = Value
        End Set
    End Property
    ''' <summary>
    ''' On serialization these Date properties are always written, so an unset tax expiry goes out
    ''' as DateTime.MinValue rather than being left out.
    ''' </summary>
    <XmlElement("dtTaxExpiry")>
    Public Property dtTaxExpiry() As Date
        Get
            Return _dtTaxExpiry.GetValueOrDefault()
        End Get
        Set(ByVal Value As Date)
            _dtTaxExpiry = Value
        End Set
    End Property
    <XmlElement("dtDOA")>
    Public Property dtDOA() As Date
        Get
            Return _dtDOA.GetValueOrDefault()
        End Get
        Set(ByVal Value As Date)
            _dtDOA = Value
        End Set
    End Property

    <XmlElement("dtDateandTimeIssued")>
    Public Property dtDateandTimeIssued() As Date
        Get
            Return _dtDateandTimeIssued
        End Get
        Set(value As Date)
            _dtDateandTimeIssued = value
        End Set
    End Property
    <XmlElement("strContactName")>
    Public Property strContactName() As String
        Get
            Return _strContactName
        End Get
        Set(ByVal Value As String)
            _strContactName = Value
        End Set
    End Property
    ''' <summary>
    ''' Address lines one to five are independent strings with no initial value, so any line not
    ''' sent stays Nothing rather than empty.
    ''' </summary>
    <XmlElement("strContactAddr1")>
    Public Property strContactAddr1() As String
        Get
            Return _strContactAddr1
        End Get
        Set(ByVal Value As String)
            _strContactAddr1 = Value
        End Set
    End Property
    <XmlElement("strContactAddr2")>
    Public Property strContactAddr2() As String
        Get
            Return _strContactAddr2
        End Get
        Set(ByVal Value As String)
            _strContactAddr2 = Value
        End Set
    End Property
    <XmlElement("strContactAddr3")>
    Public Property strContactAddr3() As String
        Get
            Return _strContactAddr3
        End Get
        Set(ByVal Value As String)
            _strContactAddr3 = Value
        End Set
    End Property
    <XmlElement("strContactAddr4")>
    Public Property strContactAddr4() As String
        Get
            Return _strContactAddr4
        End Get
        Set(ByVal Value As String)
            _strContactAddr4 = Value
        End Set
    End Property
    <XmlElement("strContactAddr5")>
    Public Property strContactAddr5() As String
        Get
            Return _strContactAddr5
        End Get
        Set(ByVal Value As String)
            _strContactAddr5 = Value
        End Set
    End Property
    <XmlElement("strContactPostCode")>
    Public Property strContactPostCode() As String
        Get
            Return _strContactPostCode
        End Get
        Set(ByVal Value As String)
            _strContactPostCode = Value
        End Set
    End Property
    <XmlElement("strContactPhone")>
    Public Property strContactPhone() As String
        Get
            Return _strContactPhone
        End Get
        Set(ByVal Value As String)
            _strContactPhone = Value
        End Set
    End Property
    <XmlElement("strContactCountry")>
    Public Property strContactCountry() As String
        Get
            Return _strContactCountry
        End Get
        Set(ByVal Value As String)
            _strContactCountry = Value
        End Set
    End Property
    <XmlElement("strTaxNumber")>
    Public Property strTaxNumber() As String
        Get
            Return _strTaxNumber
        End Get
        Set(ByVal Value As String)
            _strTaxNumber = Value
        End Set
    End Property
    <XmlElement("strReceiptNumber")>
    Public Property strReceiptNumber() As String
        Get
            Return _strReceiptNumber
        End Get
        Set(ByVal Value As String)
            _strReceiptNumber = Value
        End Set
    End Property
    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property
    <XmlElement("bitOverrideAddressQuota")>
    Public Property bitOverrideAddressQuota() As Boolean
        Get
            Return _bitOverrideAddressQuota
        End Get
        Set(ByVal Value As Boolean)
            _bitOverrideAddressQuota = Value
        End Set
    End Property
    <XmlElement("intAddressMatchCount")>
    Public Property intAddressMatchCount() As Integer
        Get
            Return _intAddressMatchCount
        End Get
        Set(ByVal Value As Integer)
            _intAddressMatchCount = Value
        End Set
    End Property
    <XmlElement("strDocumentList")>
    Public Property strDocumentList() As String
        Get
            Return _strDocumentList
        End Get
        Set(ByVal Value As String)
            _strDocumentList = Value
        End Set
    End Property
    <XmlElement("strEventNotes")>
    Public Property strEventNotes() As String
        Get
            Return _strEventNotes
        End Get
        Set(ByVal Value As String)
            _strEventNotes = Value
        End Set
    End Property
    ''' <summary>
    ''' intNewStageId defaults to 0 when the element is absent, indistinguishable from a request
    ''' that sends 0.
    ''' </summary>
    <XmlElement("intNewStageId")>
    Public Property intNewStageId() As Integer
        Get
            Return _intNewStageId
        End Get
        Set(ByVal Value As Integer)
            _intNewStageId = Value
        End Set
    End Property
End Class
#End Region '--- Request info to Edit Permit.
