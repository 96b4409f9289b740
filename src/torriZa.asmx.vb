Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

#Region "Request Object"
''' <summary>
''' Input for AddTicket. Missing Integer, Decimal, Boolean and DateTime elements take their type
''' defaults (0, False, MinValue). The Integer? and DateTime? properties stay Nothing instead, so
''' for those fields "not sent" can be told apart from zero.
''' </summary>
<XmlRoot("addTicketRequestInfo")> _
Public Class addTicketRequestInfo

#Region "Request Parameters"
    ''' <summary>
    ''' Get or Set intOrganisationID. Organisation ID of the ticket.
    ''' </summary>
    <XmlElement("intOrganisationID")> _
    Public Property intOrganisationID As Integer

    ''' <summary>
    ''' Get or Set intStageID. Stage ID of the ticket (Eg. 1 for Print PCN)
    ''' </summary>
    <XmlElement("intStageID")> _
    Public Property intStageID As Integer

    ''' <summary>
    ''' Get or Set  Warning card number (will be available if PVT was involved).
    ''' </summary>
    <XmlElement("strWarningNoticeNumber")> _
    Public Property strWarningNoticeNumber As String

    ''' <summary>
    ''' Get or Set strTicketNumber .Ticket Number
    ''' </summary>
    <XmlElement("strTicketNumber")> _
    Public Property strTicketNumber As String

    ''' <summary>
    ''' Get or Set dtDateandTimeIssued  Date and time of ticket issue
    ''' </summary>
    <XmlElement("dtDateandTimeIssued")> _
    Public Property dtDateandTimeIssued As DateTime

    ''' <summary>
    ''' Get or Set intAttendantID .Ticket issuer user ID
    ''' </summary>
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID As Integer


    ''' <summary>
    ''' Get or Set strReg   Ticket number plate (Votel code or enforcer signature if wheel clamp)
    ''' </summary>
    <XmlElement("strReg")> _
    Public Property strReg As String

    ''' <summary>
    ''' Get or Set strMake .Vehicle make (if available)
    ''' </summary>
    <XmlElement("strMake")> _
    Public Property strMake As String

    ''' <summary>
    ''' Get or Set strModel        Vehicle model (will be empty if PVT was used)
    ''' </summary>
    <XmlElement("strModel")> _
    Public Property strModel As String

    ''' <summary>
    ''' Get or Set strColour        Vehicle colour (will be empty if PVT was used)
    ''' </summary>
    <XmlElement("strColour")> _
    Public Property strColour As String

    ''' <summary>
    ''' Get or Set strHandheldID
    ''' </summary>
    <XmlElement("strHandheldID")> _
    Public Property strHandheldID As String

    ''' <summary>
    ''' Get or Set strType (Character that represents the ticket type) .(W = Wheel Clamp,S = On Street, and O = Off Street)
    ''' </summary>
    <XmlElement("strType")> _
    Public Property strType As String

    ''' <summary>
    ''' Get or Set strNotes .Enforcer notes
    ''' </summary>
    <XmlElement("strNotes")> _
    Public Property strNotes As String

    ''' <summary>
    ''' Get or Set intContraventionID .ID of the contravention selected in the handheld
    ''' </summary>
    <XmlElement("intContraventionID")> _
    Public Property intContraventionID As Integer

    ''' <summary>
    ''' Get or Set intPriority .Priority of the ticket
    ''' </summary>
    <XmlElement("intPriority")> _
    Public Property intPriority As String

    ''' <summary>
    ''' Get or Set intTaxTypeID .Ticket tax type ID (will be available only if PVT was used)
    ''' </summary>
    <XmlElement("intTaxTypeID")> _
    Public Property intTaxTypeID As Integer?

    ''' <summary>
    ''' Get or Set strTaxNumber .Coupon number (for some PVT types this field will contain this format: “Day,Hour,Minutes,seconds”)
    ''' </summary>
    <XmlElement("strTaxNumber")> _
    Public Property strTaxNumber As String

    ''' <summary>
    ''' Get or Set strAffixedVehicle. Affixed vehicle, (Yes or No)
    ''' </summary>
    <XmlElement("strAffixedVehicle")> _
    Public Property strAffixedVehicle As String

    ''' <summary>
    ''' Get or Set strValvePosition .Not used
    ''' </summary>
    <XmlElement("strValvePosition")> _
    Public Property strValvePosition As String

    ''' <summary>
    ''' Get or Set strBitValues .Validation: Not used; Affix: Handheld ID, Ticket number, in, and Valve position (example; 542-1001-N-1)
    ''' </summary>
    <XmlElement("strBitValues")> _
    Public Property strBitValues As String

    ''' <summary>
    ''' Get or Set intLocationID .ID of the location selected in the handheld
    ''' </summary>
    <XmlElement("intLocationID")> _
    Public Property intLocationID As Integer

    ''' <summary>
    ''' Get or Set intEZoneID .ID of the EZone as selected in the handheld. This field is nullable.
    ''' </summary>
    <XmlElement("intEZoneId")> _
    Public Property intEZoneId As Integer?

    ''' <summary>
    ''' Get or Set strVehicleOwnerName Name of the vehicle owner
    ''' </summary>
    <XmlElement("strVehicleOwnerName")> _
    Public Property strVehicleOwnerName As String

#Region "Vehicle Owner Address"
    ''' <summary>
    ''' Get or Set Ticket address (vehicle owner address) Line 1
    ''' </summary>
    <XmlElement("strVehicleOwnerAddr1 ")> _
    Public Property strVehicleOwnerAddr1 As String

    ''' <summary>
    ''' Get or Set Ticket address (vehicle owner address) Line 2
    ''' </summary>
    <XmlElement("strVehicleOwnerAddr2 ")> _
    Public Property strVehicleOwnerAddr2 As String

    ''' <summary>
    ''' Get or Set Ticket address (vehicle owner address) Line 3
    ''' </summary>
    <XmlElement("strVehicleOwnerAddr3 ")> _
    Public Property strVehicleOwnerAddr3 As String

    ''' <summary>
    ''' Get or Set Ticket address (vehicle owner address) Line 4
    ''' </summary>
    <XmlElement("strVehicleOwnerAddr4 ")> _
    Public Property strVehicleOwnerAddr4 As String

    ''' <summary>
    ''' Get or Set Ticket address (vehicle owner address) Line 5
    ''' </summary>
    <XmlElement("strVehicleOwnerAddr5 ")> _
    Public Property strVehicleOwnerAddr5 As String
#End Region
    ''' <summary>
    ''' Get or Set Ticket address (vehicle owner address) Postcode
    ''' </summary>
    <XmlElement("strVehicleOwnerPostCode")> _
    Public Property strVehicleOwnerPostCode As String

    ''' <summary>
    ''' Get or Set Ticket address (vehicle owner address) Country
    ''' </summary>
    <XmlElement("strVehicleOwnerCountry")> _
    Public Property strVehicleOwnerCountry As String


    ''' <summary>
    ''' Get or Set Ticket Assigned User
    ''' </summary>
    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo As Integer

    ''' <summary>
    ''' Get or Set Ticket Parking Discount Expiry
    ''' </summary>
    <XmlElement("dtDiscExpiry")>
    Public Property dtDiscExpiry As DateTime?

    ''' <summary>
    ''' Get or Set Ticket Special Indicator (Y/N)
    ''' </summary>
    <XmlElement("strSpecialIndicator")>
    Public Property strSpecialIndicator As String

    ''' <summary>
    ''' Get or Set Ticket Observation Start Date & Time
    ''' </summary>
    <XmlElement("dtObservedFrom")>
    Public Property dtObservedFrom As DateTime?

    ''' <summary>
    ''' Get or Set Ticket Observation Minutes
    ''' </summary>
    <XmlElement("intObservedMinutes")>
    Public Property intObservedMinutes As Integer

    ''' <summary>
    ''' Plain Boolean. A missing element reads as False, which cannot be told apart from an explicit
    ''' false.
    ''' </summary>
    <XmlElement("boolTaxDisplayed")>
    Public Property boolTaxDisplayed As Boolean

    ''' <summary>
    ''' Nullable, so a ticket without a tax expiry keeps Nothing rather than MinValue.
    ''' </summary>
    <XmlElement("dtTaxExpirationDate")>
    Public Property dtTaxExpirationDate As DateTime?

    <XmlElement("nvOperation")>
    Public Property nvOperation As String

#Region "Pay and Display Parameters"
    ''' <summary>
    ''' The start and end times are nullable but the amount is not. When no Pay and Display data is
    ''' sent, monPnDAmount is 0 while both dates are Nothing.
    ''' </summary>
    <XmlElement("strPnDSerialNumber")>
    Public Property strPnDSerialNumber As String

    <XmlElement("dtPnDStartDateTime")>
    Public Property dtPnDStartDateTime As DateTime?

    <XmlElement("dtPnDEndDateTime")>
    Public Property dtPnDEndDateTime As DateTime?

    <XmlElement("monPnDAmount")>
    Public Property monPnDAmount As Decimal

#End Region

#Region "Dashboard PVT Parameters"
    ''' <summary>
    ''' Dashboard serial and expiry are independent properties. Nothing here requires both to be
    ''' sent together.
    ''' </summary>
    <XmlElement("strDBSerialNumber")>
    Public Property strDBSerialNumber As String

    <XmlElement("dtDBExpiryDateTime")>
    Public Property dtDBExpiryDateTime As DateTime?

#End Region

#Region "Ticket Attachments"

    ''' <summary>
    ''' Each binAttachmentN is carried as a string and pairs with nvOriginalFileNameN of the same
    ''' number. Slots are independent, so any of the four may be empty.
    ''' </summary>
    <XmlElement("binAttachment1")>
    Public Property binAttachment1 As String

    <XmlElement("nvOriginalFileName1")>
    Public Property nvOriginalFileName1 As String

    <XmlElement("binAttachment2")>
    Public Property binAttachment2 As String

    <XmlElement("nvOriginalFileName2")>
    Public Property nvOriginalFileName2 As String

    <XmlElement("binAttachment3")>
    Public Property binAttachment3 As String

    <XmlElement("nvOriginalFileName3")>
    Public Property nvOriginalFileName3 As String

    <XmlElement("binAttachment4")>
    Public Property binAttachment4 As String

    <XmlElement("nvOriginalFileName4")>
    Public Property nvOriginalFileName4 As String

#End Region

#Region " EPContravention Parameters "
    ''' <summary>
    ''' Nullable Decimal, so a missing cost stays Nothing instead of becoming 0 like monPnDAmount.
    ''' </summary>
    <XmlElement("mon_EPContraventionCost")>
    Public Property mon_EPContraventionCost As Decimal?
#End Region

    ''' <summary>
    ''' Carried as a string, so any markup inside is escaped as text by XmlSerializer and is not
    ''' parsed against this contract.
    ''' </summary>
    <XmlElement("str_XMLData")>
    Public Property str_XMLData As String

    'Plate Details
    <XmlElement("str_PlateCountry")>
    Public Property str_PlateCountry As String

    <XmlElement("str_PlateCategory")>
    Public Property str_PlateCategory As String

    <XmlElement("str_Platetype")>
    Public Property str_Platetype As String

    <XmlElement("nvLocaleId")>
    Public Property nvLocaleId As String

#Region "Vehicle Plate Info"
    ''' <summary>
    ''' Numeric IDs that sit alongside the text fields str_PlateCountry, str_PlateCategory and
    ''' str_Platetype. The two sets are separate properties, and nothing in this class keeps them
    ''' consistent.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intVehiclePlateCountryID")>
    Public Property intVehiclePlateCountryID As Integer

    <System.Xml.Serialization.XmlElement("intVehiclePlateCategoryID")>
    Public Property intVehiclePlateCategoryID As Integer

    <System.Xml.Serialization.XmlElement("intVehiclePlateTypeID")>
    Public Property intVehiclePlateTypeID As Integer
#End Region

#End Region

End Class
#End Region
