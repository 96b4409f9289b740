' Exposes one SOAP web method that edits a permit by handing the request object to BO_Permit and
' returning that object's response. The request class carries permit, address, contact, stage and
' event values as XML elements named after its properties. The response carries an error code, an
' error message and a permit ID. The method sets the request on BO_Permit before calling its
' EditPermit method. On success it returns the business object's own response, and it turns any
' exception into ErrorCode and ErrorMessage instead of a SOAP fault.
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols
Imports torriZa.BO

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to add new Permit.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class EditPermit
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' ASP.NET exposes this method as an operation of the EditPermit service that takes and returns
    ''' the two info classes below as XML.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to add new Permit,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function EditPermit(ByVal objRequest As EditPermitRequestInfo) As EditPermitResponseInfo
        ' The response is created up front so the catch block has an object to write the error
        ' into, even when BO_Permit fails before producing one.
        Dim objResponse As New EditPermitResponseInfo
        Dim objPermit As New BO_Permit
        With objPermit
            .EditPermitRequestInfo = objRequest
            ' The request is assigned before the Try. Only the call and the read of its response
            ' are guarded, so errors there reach the caller as ErrorCode and ErrorMessage rather
            ' than as a SOAP fault.
            Try
                .EditPermit()
                ' On success the response created above is replaced by the business object's own,
                ' so the caller sees exactly the values BO_Permit set.
                objResponse = objPermit.EditPermitResponseInfo
            Catch ex As Exception
                ' In a Catch block Visual Basic fills Err from the caught exception, so Err.Number
                ' is derived from it. The number is stored as text because ErrorCode is a String;
                ' for example, 5 is sent as "5".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objPermit = Nothing
        Return objResponse
    End Function
End Class

<Xml.Serialization.XmlRoot("EditPermitResponseInfo")>
Public Class EditPermitResponseInfo
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
    ''' <summary>
    ''' intPermitId has no initialiser and serializes as 0 unless a value is set.
    ''' </summary>
    <Xml.Serialization.XmlElement("intPermitId")>
    Public Property intPermitId() As Integer

    ''' <summary>
    ''' Both strings start empty so they serialize as empty elements, because XmlSerializer leaves
    ''' out elements for string members that are Nothing. The catch path overwrites both.
    ''' </summary>
    Public Sub New()
        ErrorCode = "" : ErrorMessage = ""

    End Sub

End Class

''' <summary>
''' XmlSerializer fills this class from the SOAP body by element name. Any element the client leaves
''' out keeps its type default: 0 for Integer, False for Boolean and Nothing for String.
''' </summary>
<Xml.Serialization.XmlRoot("EditPermitRequestInfo")>
Public Class EditPermitRequestInfo
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String

    'Added for Stage.
    <XmlElement("intNextStage")>
    Public Property intNextStage() As Integer
    <XmlElement("IsSaveStage")>
    Public Property IsSaveStage() As Boolean
    ''' <summary>
    ''' Both stage numbers read as 0 when the client omits them, so an omitted stage can't be told
    ''' apart from stage 0.
    ''' </summary>
    <XmlElement("intNextStageIfBalanceHigh")>
    Public Property intNextStageIfBalanceHigh() As Integer


    'Added parameter for the Procedure - GTKT_SP_InsertPermit
    '----------------------------------------------------------
    <XmlElement("intOperationID")>
    Public Property intOperationID() As Integer
    <XmlElement("pstrDescCol")>
    Public Property pstrDescCol() As String
    <XmlElement("pstrStatus")>
    Public Property pstrStatus() As String
    <XmlElement("pintEventTypeID")>
    Public Property pintEventTypeID() As Integer
    <XmlElement("pintEventDescID")>
    Public Property pintEventDescID() As Integer

    ''' <summary>
    ''' These auto-implemented properties are read and written by XmlSerializer just like the
    ''' explicit ones; an absent count reads as 0.
    ''' </summary>
    <XmlElement("CountIssuedToThisAddress")>
    Public Property CountIssuedToThisAddress() As Integer
    <XmlElement("intNoOfVehiclesAdded")>
    Public Property intNoOfVehiclesAdded() As Integer
    <XmlElement("strEmissionBands")>
    Public Property strEmissionBands() As String
    ''' <summary>
    ''' The property is typed String while its backing field is Integer, so Visual Basic converts on
    ''' each access. Setting "42" stores 42, and reading gives back "42". Text that can't be read as
    ''' a number makes the setter throw InvalidCastException during deserialization.
    ''' </summary>
    <XmlElement("intPermitID")>
    Public Property intPermitID() As String
        Get
            Return _intPermitID
        End Get
        Set(ByVal Value As String)
            _intPermitID = value
        End Set
    End Property

    ''' <summary>
    ''' From here on the explicit properties read and write the private fields declared at the end
    ''' of the class, without checking the values.
    ''' </summary>
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("intOrganisationID")>
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationID = Value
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

    ''' <summary>
    ''' The backing field is Nullable(Of Date) but the property is Date, so reading it before a
    ''' value is set gives Date.MinValue, as it does for dtValidUntil and dtDOA.
    ''' </summary>
    <XmlElement("dtIssueDate")>
    Public Property dtIssueDate() As Date
        Get
            Return _dtIssueDate.GetValueOrDefault()
        End Get
        Set(ByVal Value As Date)
            _dtIssueDate = Value
        End Set
    End Property

    <XmlElement("dtValidUntil")>
    Public Property dtValidUntil() As Date
        Get
            Return _dtValidUntil.GetValueOrDefault()
        End Get
        Set(ByVal Value As Date)
            ' Assigning a Date always gives the nullable field a value, so once set it can't be
            ' returned to the unset state through this property.
            _dtValidUntil = Value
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

    <XmlElement("strSalutation")>
    Public Property strSalutation() As String
        Get
            Return _strSalutation
        End Get
        Set(ByVal Value As String)
            _strSalutation = Value
        End Set
    End Property

    <XmlElement("strFirstName")>
    Public Property strFirstName() As String
        Get
            Return _strFirstName
        End Get
        Set(ByVal Value As String)
            _strFirstName = Value
        End Set
    End Property
    <XmlElement("strSurName")>
    Public Property strSurName() As String
        Get
            Return _strSurName
        End Get
        Set(ByVal Value As String)
            _strSurName = Value
        End Set
    End Property

    <XmlElement("strBusinessName")>
    Public Property strBusinessName() As String
        Get
            Return _strBusinessName
        End Get
        Set(ByVal Value As String)
            _strBusinessName = Value
        End Set
    End Property

    <XmlElement("strFlatAppNo")>
    Public Property strFlatAppNo() As String
        Get
            Return _strFlatAppNo
        End Get
        Set(ByVal Value As String)
            _strFlatAppNo = Value
        End Set
    End Property

    <XmlElement("strFlatAppType")>
    Public Property strFlatAppType() As String
        Get
            Return _strFlatAppType
        End Get
        Set(ByVal Value As String)
            _strFlatAppType = Value
        End Set
    End Property

    <XmlElement("strHouseNameNo")>
    Public Property strHouseNameNo() As String
        Get
            Return _strHouseNameNo
        End Get
        Set(ByVal Value As String)
            _strHouseNameNo = Value
        End Set
    End Property

    <XmlElement("strStreetName")>
    Public Property strStreetName() As String
        Get
            Return _strStreetName
        End Get
        Set(ByVal Value As String)
            _strStreetName = Value
        End Set
    End Property

    <XmlElement("strContactAddr2 ")>
    Public Property strContactAddr2() As String
        Get
            Return _strContactAddr2
        End Get
        Set(ByVal Value As String)
            _strContactAddr2 = Value
        End Set
    End Property

    <XmlElement("strContactAddr3 ")>
    Public Property strContactAddr3() As String
        Get
            Return _strContactAddr3
        End Get
        Set(ByVal Value As String)
            _strContactAddr3 = Value
        End Set
    End Property

    <XmlElement("strContactAddr4 ")>
    Public Property strContactAddr4() As String
        Get
            Return _strContactAddr4
        End Get
        Set(ByVal Value As String)
            _strContactAddr4 = Value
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

    <XmlElement("strContactMobile")>
    Public Property strContactMobile() As String
        Get
            Return _strContactMobile
        End Get
        Set(ByVal Value As String)
            _strContactMobile = Value
        End Set
    End Property
    <XmlElement("strContactEmail")>
    Public Property strContactEmail() As String
        Get
            Return _strContactEmail
        End Get
        Set(ByVal Value As String)
            _strContactEmail = Value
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


    ''' <summary>
    ''' This flag stays False unless the client sends true or 1, the two true forms of xs:boolean.
    ''' </summary>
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
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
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


    <XmlElement("strVehicleDetails")>
    Public Property strVehicleDetails() As String
        Get
            Return _strVehicleDetails
        End Get
        Set(ByVal Value As String)
            _strVehicleDetails = Value
        End Set
    End Property
    ''' <summary>
    ''' Double is a binary floating-point type, so amounts such as 0.1 are held approximately;
    ''' ReturnToNTORequestInfo uses Decimal for its charge.
    ''' </summary>
    <XmlElement("monPermitCost")>
    Public Property monPermitCost() As Double
        Get
            Return _monPermitCost
        End Get
        Set(ByVal Value As Double)
            _monPermitCost = Value
        End Set
    End Property

    ''' <summary>
    ''' A request without this element leaves auto-renew False, so it is on only when the client
    ''' sends it as true.
    ''' </summary>
    <XmlElement("isAutoRenew")>
    Public Property isAutoRenew() As Boolean
        Get
            Return _isAutoRenew
        End Get
        Set(ByVal Value As Boolean)
            _isAutoRenew = Value
        End Set
    End Property
    ' Declare private member variables
    Private _intPermitID As Integer
    ''' <summary>
    ''' These fields back the explicit properties above. The auto-implemented properties near the
    ''' top of the class keep their own hidden fields.
    ''' </summary>
    Private _intAttendantID As Integer
    Private _intOrganisationID As Integer
    Private _strPermitNumber As String
    Private _intPermitTypeId As Integer
    Private _intPermitZoneId As Integer
    ''' <summary>
    ''' The three date fields are Nullable, so they start as Nothing, while every other field starts
    ''' at its type default.
    ''' </summary>
    Private _dtIssueDate As Nullable(Of Date)
    Private _dtValidUntil As Nullable(Of Date)
    Private _dtDOA As Nullable(Of Date)
    Private _strSalutation As String
    Private _strFirstName As String
    Private _strSurName As String
    Private _strBusinessName As String
    Private _strFlatAppNo As String
    Private _strFlatAppType As String
    Private _strHouseNameNo As String
    Private _strStreetName As String
    Private _strContactAddr2 As String
    Private _strContactAddr3 As String
    Private _strContactAddr4 As String
    Private _strContactPostCode As String
    Private _strContactPhone As String
    Private _strContactMobile As String
    Private _strContactEmail As String
    Private _strNotes As String
    Private _bitOverrideAddressQuota As Boolean
    Private _intAddressMatchCount As Integer
    Private _strDocumentList As String
    Private _intStageID As Integer
    Private _strEventNotes As String
    Private _strVehicleDetails As String
    Private _monPermitCost As Double
    Private _isAutoRenew As Boolean

End Class
