Imports System.Xml.Serialization

''' <summary>
''' Deserialized body of the addPermit web method, which AddPermit passes whole to
''' BO_Permit.addPermitRequestInfo without reading any field itself. Each property maps to the
''' element named in its XmlElement attribute. When an element is absent, value types fall back to 0
''' or False and strings to Nothing, so receiving code cannot tell a missing value from an explicit
''' zero.
''' </summary>
<XmlRoot("addPermitRequestInfo")> _
Public Class addPermitRequestInfo

    ''' <summary>
    ''' This element is intAttendantID with "ID", unlike the resubmit request's intAttendantId. XML
    ''' matching is case-sensitive, so each request type needs its own spelling.
    ''' </summary>
    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    ''' <summary>
    ''' Spelled with "Organisation", so the element is intOrganisationID. A client sending
    ''' intOrganizationID is ignored, and the value stays 0.
    ''' </summary>
    Private _intOrganisationID As Integer
    <XmlElement("intOrganisationID")> _
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal value As Integer)
            _intOrganisationID = value
        End Set
    End Property

    Private _strPermitNumber As String
    <XmlElement("strPermitNumber")> _
    Public Property strPermitNumber() As String
        Get
            Return _strPermitNumber
        End Get
        Set(ByVal value As String)
            _strPermitNumber = value
        End Set
    End Property

    Private _intPermitTypeId As Integer
    <XmlElement("intPermitTypeId")> _
    Public Property intPermitTypeId() As Integer
        Get
            Return _intPermitTypeId
        End Get
        Set(ByVal value As Integer)
            _intPermitTypeId = value
        End Set
    End Property

    Private _intPermitZoneId As Integer
    <XmlElement("intPermitZoneId")> _
    Public Property intPermitZoneId() As Integer
        Get
            Return _intPermitZoneId
        End Get
        Set(ByVal value As Integer)
            _intPermitZoneId = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is nullable, but the public property is a plain DateTime. A date never set
    ''' reads as DateTime.MinValue through GetValueOrDefault, and any assignment, even of MinValue,
    ''' gives the field a value. XmlSerializer only sees the DateTime property, so an omitted
    ''' dtIssueDate element and an explicit minimum value read the same.
    ''' </summary>
    Private _dtIssueDate As DateTime?
    <XmlElement("dtIssueDate")> _
    Public Property dtIssueDate() As DateTime
        Get
            Return _dtIssueDate.GetValueOrDefault()
        End Get
        Set(ByVal value As DateTime)
            _dtIssueDate = value
        End Set
    End Property

    ''' <summary>
    ''' Same nullable-backed pattern as dtIssueDate. When both are unset, comparing dtValidUntil
    ''' with dtIssueDate finds two equal DateTime.MinValue values.
    ''' </summary>
    Private _dtValidUntil As DateTime?
    <XmlElement("dtValidUntil")> _
    Public Property dtValidUntil() As DateTime
        Get
            Return _dtValidUntil.GetValueOrDefault()
        End Get
        Set(ByVal value As DateTime)
            _dtValidUntil = value
        End Set
    End Property

    ''' <summary>
    ''' Third field using the nullable-backed pattern. The field is private and only this property
    ''' touches it, so whether it holds a value is never visible outside the class.
    ''' </summary>
    Private _dtDOA As DateTime?
    <XmlElement("dtDOA")> _
    Public Property dtDOA() As DateTime
        Get
            Return _dtDOA.GetValueOrDefault()
        End Get
        Set(ByVal value As DateTime)
            _dtDOA = value
        End Set
    End Property

    Private _strSalutation As String
    <XmlElement("strSalutation")> _
    Public Property strSalutation() As String
        Get
            Return _strSalutation
        End Get
        Set(ByVal value As String)
            _strSalutation = value
        End Set
    End Property

    ''' <summary>
    ''' Name fields are plain strings with no length or presence checks here, and each is Nothing
    ''' when its element is absent.
    ''' </summary>
    Private _strFirstName As String
    <XmlElement("strFirstName")> _
    Public Property strFirstName() As String
        Get
            Return _strFirstName
        End Get
        Set(ByVal value As String)
            _strFirstName = value
        End Set
    End Property

    Private _strSurName As String
    <XmlElement("strSurName")> _
    Public Property strSurName() As String
        Get
            Return _strSurName
        End Get
        Set(ByVal value As String)
            _strSurName = value
        End Set
    End Property

    Private _strBusinessName As String
    <XmlElement("strBusinessName")> _
    Public Property strBusinessName() As String
        Get
            Return _strBusinessName
        End Get
        Set(ByVal value As String)
            _strBusinessName = value
        End Set
    End Property

    Private _strFlatAppNo As String
    <XmlElement("strFlatAppNo")> _
    Public Property strFlatAppNo() As String
        Get
            Return _strFlatAppNo
        End Get
        Set(ByVal value As String)
            _strFlatAppNo = value
        End Set
    End Property

    Private _strFlatAppType As String
    <XmlElement("strFlatAppType")> _
    Public Property strFlatAppType() As String
        Get
            Return _strFlatAppType
        End Get
        Set(ByVal value As String)
            _strFlatAppType = value
        End Set
    End Property

    ''' <summary>
    ''' The address parts travel as separate elements and are not combined or validated in this
    ''' class.
    ''' </summary>
    Private _strHouseNameNo As String
    <XmlElement("strHouseNameNo")> _
    Public Property strHouseNameNo() As String
        Get
            Return _strHouseNameNo
        End Get
        Set(ByVal value As String)
            _strHouseNameNo = value
        End Set
    End Property

    Private _strStreetName As String
    <XmlElement("strStreetName")> _
    Public Property strStreetName() As String
        Get
            Return _strStreetName
        End Get
        Set(ByVal value As String)
            _strStreetName = value
        End Set
    End Property

    Private _strContactAddr2 As String
    <XmlElement("strContactAddr2 ")> _
    Public Property strContactAddr2() As String
        Get
            Return _strContactAddr2
        End Get
        Set(ByVal value As String)
            _strContactAddr2 = value
        End Set
    End Property

    Private _strContactAddr3 As String
    <XmlElement("strContactAddr3 ")> _
    Public Property strContactAddr3() As String
        Get
            Return _strContactAddr3
        End Get
        Set(ByVal value As String)
            _strContactAddr3 = value
        End Set
    End Property

    Private _strContactAddr4 As String
    <XmlElement("strContactAddr4 ")> _
    Public Property strContactAddr4() As String
        Get
            Return _strContactAddr4
        End Get
        Set(ByVal value As String)
            _strContactAddr4 = value
        End Set
    End Property

    Private _strContactPostCode As String
    <XmlElement("strContactPostCode")> _
    Public Property strContactPostCode() As String
        Get
            Return _strContactPostCode
        End Get
        Set(ByVal value As String)
            _strContactPostCode = value
        End Set
    End Property

    Private _strContactPhone As String
    <XmlElement("strContactPhone")> _
    Public Property strContactPhone() As String
        Get
            Return _strContactPhone
        End Get
        Set(ByVal value As String)
            _strContactPhone = value
        End Set
    End Property

    Private _strContactMobile As String
    <XmlElement("strContactMobile")> _
    Public Property strContactMobile() As String
        Get
            Return _strContactMobile
        End Get
        Set(ByVal value As String)
            _strContactMobile = value
        End Set
    End Property

    Private _strContactEmail As String
    <XmlElement("strContactEmail")> _
    Public Property strContactEmail() As String
        Get
            Return _strContactEmail
        End Get
        Set(ByVal value As String)
            _strContactEmail = value
        End Set
    End Property

    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    ''' <summary>
    ''' A Boolean reads False when its element is absent, so a client must send true explicitly for
    ''' it to be set.
    ''' </summary>
    Private _bitOverrideAddressQuota As Boolean
    <XmlElement("bitOverrideAddressQuota")> _
    Public Property bitOverrideAddressQuota() As Boolean
        Get
            Return _bitOverrideAddressQuota
        End Get
        Set(ByVal value As Boolean)
            _bitOverrideAddressQuota = value
        End Set
    End Property

    ''' <summary>
    ''' Supplied by the client as a number and not computed here; it is 0 when omitted.
    ''' </summary>
    Private _intAddressMatchCount As Integer
    <XmlElement("intAddressMatchCount")> _
    Public Property intAddressMatchCount() As Integer
        Get
            Return _intAddressMatchCount
        End Get
        Set(ByVal value As Integer)
            _intAddressMatchCount = value
        End Set
    End Property

    ''' <summary>
    ''' A single string rather than a collection, so any list structure lives inside the text the
    ''' client sends as one element.
    ''' </summary>
    Private _strDocumentList As String
    <XmlElement("strDocumentList")> _
    Public Property strDocumentList() As String
        Get
            Return _strDocumentList
        End Get
        Set(ByVal value As String)
            _strDocumentList = value
        End Set
    End Property

    ''' <summary>
    ''' Integer here and 0 when the element is missing, so an omitted stage and an explicit 0 look
    ''' the same to the receiver.
    ''' </summary>
    Private _intStageID As Integer
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    ''' <summary>
    ''' A separate element from strNotes; both are free text, and neither is checked in this class.
    ''' </summary>
    Private _strEventNotes As String
    <XmlElement("strEventNotes")> _
    Public Property strEventNotes() As String
        Get
            Return _strEventNotes
        End Get
        Set(ByVal value As String)
            _strEventNotes = value
        End Set
    End Property

    ''' <summary>
    ''' Vehicle details come as one string, like strDocumentList, so any inner format is left to the
    ''' client and the receiving code.
    ''' </summary>
    Private _strVehicleDetails As String
    <XmlElement("strVehicleDetails")> _
    Public Property strVehicleDetails() As String
        Get
            Return _strVehicleDetails
        End Get
        Set(ByVal value As String)
            _strVehicleDetails = value
        End Set
    End Property

    ''' <summary>
    ''' The cost is a Double, so amounts such as 0.1 are binary approximations, and XmlSerializer
    ''' reads and writes it as xs:double.
    ''' </summary>
    Private _monPermitCost As Double
    <XmlElement("monPermitCost")> _
    Public Property monPermitCost() As Double
        Get
            Return _monPermitCost
        End Get
        Set(ByVal value As Double)
            _monPermitCost = value
        End Set
    End Property

    Private _isAutoRenew As Boolean
    <XmlElement("isAutoRenew")> _
    Public Property isAutoRenew() As Boolean
        Get
            Return _isAutoRenew
        End Get
        Set(ByVal value As Boolean)
            _isAutoRenew = value
        End Set
    End Property

    ''' <summary>
    ''' One string element, so several bands must be encoded in its text by the sender.
    ''' </summary>
    Private _strEmissionBands As String
    <XmlElement("strEmissionBands")> _
    Public Property strEmissionBands() As String
        Get
            Return _strEmissionBands
        End Get
        Set(ByVal value As String)
            _strEmissionBands = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from strVehicleDetails, and nothing here checks that this count matches that
    ''' text.
    ''' </summary>
    Private _intNoOfVehiclesAdded As Integer
    <XmlElement("intNoOfVehiclesAdded")> _
    Public Property intNoOfVehiclesAdded() As Integer
        Get
            Return _intNoOfVehiclesAdded
        End Get
        Set(ByVal value As Integer)
            _intNoOfVehiclesAdded = value
        End Set
    End Property

    ''' <summary>
    ''' Free-text locale code, Nothing when omitted.
    ''' </summary>
    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property
    ''' <summary>
    ''' The element intLocationId differs in case from the property intLocationID. Clients must send
    ''' the element name, not the property name.
    ''' </summary>
    Private _intLocationId As Integer
    <XmlElement("intLocationId")> _
           Public Property intLocationID() As Integer
        Get
            Return _intLocationId
        End Get
        Set(ByVal value As Integer)
            _intLocationId = value
        End Set
    End Property
End Class
