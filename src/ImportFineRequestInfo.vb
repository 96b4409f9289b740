' Carries one fine record into the fine import service as XML: identifiers, event data, dates,
' court and defaulter codes, contact details and amounts. Each value is a public read/write
' property over a private backing field, tagged with an XmlElement name that matches the property
' name. XmlSerializer fills it from the SOAP request, and the web method passes it to BO_Fine
' unchanged.
Imports System.Xml.Serialization
''' <summary>
''' When serialized directly by XmlSerializer, the root element is ImportPermitRequestInfo and not
''' the class name, so documents must use that element name.
''' </summary>
<XmlRoot("ImportPermitRequestInfo")>
Public Class ImportFineRequestInfo

    ''' <summary>
    ''' Integer values cannot be empty. An absent element deserializes as 0, so a missing value
    ''' cannot be told apart from an explicit 0.
    ''' </summary>
    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(value As Integer)
            _intAttendantID = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other Integer identifiers, this defaults to 0 when the element is left out of the
    ''' request.
    ''' </summary>
    Private _intOrganisationID As Integer
    <XmlElement("intOrganisationID")>
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(value As Integer)
            _intOrganisationID = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer identifier, held separately from the string nvFineID further down. The two are
    ''' independent properties, and neither one is derived from the other.
    ''' </summary>
    Private _intFineID As Integer
    <XmlElement("intFineID")>
    Public Property intFineID() As Integer
        Get
            Return _intFineID
        End Get
        Set(value As Integer)
            _intFineID = value
        End Set
    End Property
    Private _intStageID As Integer
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(value As Integer)
            _intStageID = value
        End Set
    End Property

    ''' <summary>
    ''' Integer, defaulting to 0 when absent, like the other Integer identifiers.
    ''' </summary>
    Private _intFineBatchFileID As Integer
    <XmlElement("intFineBatchFileID")>
    Public Property intFineBatchFileID() As Integer
        Get
            Return _intFineBatchFileID
        End Get
        Set(value As Integer)
            _intFineBatchFileID = value
        End Set
    End Property

    ''' <summary>
    ''' Each date is kept as a Nullable(Of Date) but exposed as a plain Date. Before the first set
    ''' the field has no value and the getter returns Date.MinValue through GetValueOrDefault. After
    ''' any set, the exact value is returned. A record that never received dtDueDate therefore reads
    ''' back as Date.MinValue and is serialized with that value.
    ''' </summary>
    Private _dtDueDate As Date?
    <XmlElement("dtDueDate")>
    Public Property dtDueDate() As Date
        Get
            Return _dtDueDate.GetValueOrDefault()
        End Get
        Set(value As Date)
            _dtDueDate = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same nullable pattern as dtDueDate: Date.MinValue until it is first set.
    ''' </summary>
    Private _dtCourtDate As Date?
    <XmlElement("dtCourtDate")>
    Public Property dtCourtDate() As Date
        Get
            Return _dtCourtDate.GetValueOrDefault()
        End Get
        Set(value As Date)
            _dtCourtDate = value
        End Set
    End Property

    ''' <summary>
    ''' Same nullable pattern. An unset import timestamp reads as Date.MinValue and not as the
    ''' current time.
    ''' </summary>
    Private _dtImportedDateTime As Date?
    <XmlElement("dtImportedDateTime")>
    Public Property dtImportedDateTime() As Date
        Get
            Return _dtImportedDateTime.GetValueOrDefault()
        End Get
        Set(value As Date)
            _dtImportedDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' Same nullable pattern as the other dates in this class, unlike the plain Date used for event
    ''' times in the letter request.
    ''' </summary>
    Private _dtEventDateTime As Date?
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime.GetValueOrDefault()
        End Get
        Set(value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' The last of the nullable dates. It also reads as Date.MinValue until it is assigned.
    ''' </summary>
    Private _dtExtractDate As Date?
    <XmlElement("dtExtractDate")>
    Public Property dtExtractDate() As Date
        Get
            Return _dtExtractDate.GetValueOrDefault()
        End Get
        Set(value As Date)
            _dtExtractDate = value
        End Set
    End Property

    ''' <summary>
    ''' EventDescID and EventTypeID are Integers and default to 0. EventDescCol and EventStatus are
    ''' strings and stay Nothing when absent.
    ''' </summary>
    Private _EventDescID As Integer
    <XmlElement("EventDescID")>
    Public Property EventDescID() As Integer
        Get
            Return _EventDescID
        End Get
        Set(value As Integer)
            _EventDescID = value
        End Set
    End Property

    ''' <summary>
    ''' String properties are Nothing when their element is missing. An empty element such as
    ''' &lt;EventDescCol/&gt; deserializes as an empty string instead.
    ''' </summary>
    Private _EventDescCol As String
    <XmlElement("EventDescCol")>
    Public Property EventDescCol() As String
        Get
            Return _EventDescCol
        End Get
        Set(value As String)
            _EventDescCol = value
        End Set
    End Property
    Private _EventTypeID As Integer
    <XmlElement("EventTypeID")>
    Public Property EventTypeID() As Integer
        Get
            Return _EventTypeID
        End Get
        Set(value As Integer)
            _EventTypeID = value
        End Set
    End Property

    Private _EventStatus As String
    <XmlElement("EventStatus")>
    Public Property EventStatus() As String
        Get
            Return _EventStatus
        End Get
        Set(value As String)
            _EventStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as received. No trimming or validation takes place in this class.
    ''' </summary>
    Private _nvFileName As String
    <XmlElement("nvFileName")>
    Public Property nvFileName() As String
        Get
            Return _nvFileName
        End Get
        Set(value As String)
            _nvFileName = value
        End Set
    End Property
    ''' <summary>
    ''' A string, so leading zeros or letters in the fine number survive the round trip unchanged.
    ''' </summary>
    Private _nvFineNumber As String
    <XmlElement("nvFineNumber")>
    Public Property nvFineNumber() As String
        Get
            Return _nvFineNumber
        End Get
        Set(value As String)
            _nvFineNumber = value
        End Set
    End Property

    Private _nvStatusType As String
    <XmlElement("nvStatusType")>
    Public Property nvStatusType() As String
        Get
            Return _nvStatusType
        End Get
        Set(value As String)
            _nvStatusType = value
        End Set
    End Property

    ''' <summary>
    ''' Codes are kept as free-form strings. Any format or length rule is up to the code that
    ''' consumes this object.
    ''' </summary>
    Private _nvCompanyCode As String
    <XmlElement("nvCompanyCode")>
    Public Property nvCompanyCode() As String
        Get
            Return _nvCompanyCode
        End Get
        Set(value As String)
            _nvCompanyCode = value
        End Set
    End Property

    Private _nvDistrictCourtCode As String
    <XmlElement("nvDistrictCourtCode")>
    Public Property nvDistrictCourtCode() As String
        Get
            Return _nvDistrictCourtCode
        End Get
        Set(value As String)
            _nvDistrictCourtCode = value
        End Set
    End Property

    Private _nvDCOfficeName As String
    <XmlElement("nvDCOfficeName")>
    Public Property nvDCOfficeName() As String
        Get
            Return _nvDCOfficeName
        End Get
        Set(value As String)
            _nvDCOfficeName = value
        End Set
    End Property

    Private _nvDefaulterACcode As String
    <XmlElement("nvDefaulterACcode")>
    Public Property nvDefaulterACcode() As String
        Get
            Return _nvDefaulterACcode
        End Get
        Set(value As String)
            _nvDefaulterACcode = value
        End Set
    End Property

    ''' <summary>
    ''' A string, unlike the Integer identifiers at the top of the class.
    ''' </summary>
    Private _nvDefaulterID As String
    <XmlElement("nvDefaulterID")>
    Public Property nvDefaulterID() As String
        Get
            Return _nvDefaulterID
        End Get
        Set(value As String)
            _nvDefaulterID = value
        End Set
    End Property

    Private _nvCaseNumber As String
    <XmlElement("nvCaseNumber")>
    Public Property nvCaseNumber() As String
        Get
            Return _nvCaseNumber
        End Get
        Set(value As String)
            _nvCaseNumber = value
        End Set
    End Property

    Private _nvOffenceCode As String
    <XmlElement("nvOffenceCode")>
    Public Property nvOffenceCode() As String
        Get
            Return _nvOffenceCode
        End Get
        Set(value As String)
            _nvOffenceCode = value
        End Set
    End Property
    Private _nvOffenceDescription As String
    <XmlElement("nvOffenceDescription")>
    Public Property nvOffenceDescription() As String
        Get
            Return _nvOffenceDescription
        End Get
        Set(value As String)
            _nvOffenceDescription = value
        End Set
    End Property

    ''' <summary>
    ''' The string counterpart of intFineID. Both are serialized, each under its own element name.
    ''' </summary>
    Private _nvFineID As String
    <XmlElement("nvFineID")>
    Public Property nvFineID() As String
        Get
            Return _nvFineID
        End Get
        Set(value As String)
            _nvFineID = value
        End Set
    End Property

    Private _nvCourtVenueCode As String
    <XmlElement("nvCourtVenueCode")>
    Public Property nvCourtVenueCode() As String
        Get
            Return _nvCourtVenueCode
        End Get
        Set(value As String)
            _nvCourtVenueCode = value
        End Set
    End Property
    Private _nvCourtVenueDesc As String
    <XmlElement("nvCourtVenueDesc")>
    Public Property nvCourtVenueDesc() As String
        Get
            Return _nvCourtVenueDesc
        End Get
        Set(value As String)
            _nvCourtVenueDesc = value
        End Set
    End Property

    Private _nvStatus As String
    <XmlElement("nvStatus")>
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(value As String)
            _nvStatus = value
        End Set
    End Property
    ''' <summary>
    ''' A string, not a number, so whatever text the caller sends is passed through unchanged.
    ''' </summary>
    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(value As String)
            _nvLocaleID = value
        End Set
    End Property
    ''' <summary>
    ''' Free text. Line breaks inside the XML element text are carried through by the serializer.
    ''' </summary>
    Private _ntxtNotes As String
    <XmlElement("ntxtNotes")>
    Public Property ntxtNotes() As String
        Get
            Return _ntxtNotes
        End Get
        Set(value As String)
            _ntxtNotes = value
        End Set
    End Property
    ''' <summary>
    ''' Only a name and a single address line are carried for the contact.
    ''' </summary>
    Private _nvContactName As String
    <XmlElement("nvContactName")>
    Public Property nvContactName() As String
        Get
            Return _nvContactName
        End Get
        Set(value As String)
            _nvContactName = value
        End Set
    End Property

    Private _nvContactAddr1 As String
    <XmlElement("nvContactAddr1")>
    Public Property nvContactAddr1() As String
        Get
            Return _nvContactAddr1
        End Get
        Set(value As String)
            _nvContactAddr1 = value
        End Set
    End Property
    ''' <summary>
    ''' monAmount and monBalance are Doubles and default to 0 when absent. Neither is checked
    ''' against the other here.
    ''' </summary>
    Private _monAmount As Double
    <XmlElement("monAmount")>
    Public Property monAmount() As Double
        Get
            Return _monAmount
        End Get
        Set(value As Double)
            _monAmount = value
        End Set
    End Property

    Private _monBalance As Double
    <XmlElement("monBalance")>
    Public Property monBalance() As Double
        Get
            Return _monBalance
        End Get
        Set(value As Double)
            _monBalance = value
        End Set
    End Property

End Class
