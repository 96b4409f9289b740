Imports torriZa.BO
Imports System.Web.Services
Imports System.Xml.Serialization

#Region "RequestResponse"
''' <summary>
''' Carries one contact as a flat XML message: ticket, attendant, category, organisation and contact
''' IDs, personal names, two forms of address, phone, email, notes, locale and language. It holds no
''' logic and validates nothing, so required fields, lengths and formats are whatever its receiver
''' enforces. XmlSerializer needs the implicit public parameterless constructor and the public
''' read/write properties below; adding a constructor with parameters and no parameterless one would
''' stop it from being deserialized.
''' </summary>
<XmlRoot("AddContactRequestInfo")> _
Public Class AddContactRequestInfo

    ''' <summary>
    ''' When an element is missing from incoming XML, the serializer leaves the field at its
    ''' default, so these Integer IDs read as 0 and the strings as Nothing; a caller cannot tell
    ''' "not sent" from an explicit 0.
    ''' </summary>
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intContactCategoryID As Integer
    Private _nvSalutation As String
    Private _nvFirstName As String
    Private _nvSurName As String
    ''' <summary>
    ''' Five free-form address lines sit alongside the structured house, street and flat fields
    ''' declared below; nothing here keeps the two forms in step, so a sender may fill either, both
    ''' or neither.
    ''' </summary>
    Private _nvAddressLine1 As String
    Private _nvAddressLine2 As String
    Private _nvAddressLine3 As String
    Private _nvAddressLine4 As String
    Private _nvAddressLine5 As String
    Private _nvPostCode As String
    Private _nvCountry As String
    Private _nvEmail As String
    Private _nvPhoneNo As String
    ''' <summary>
    ''' The lower-case m in the field name does not reach the wire: the nvMobileNo property and its
    ''' XmlElement attribute set the element name.
    ''' </summary>
    Private _nvmobileNo As String
    Private _nvComment As String
    Private _ntxtNotes As String
    Private _nv_BusinessName As String
    Private _nv_HouseNumberName As String
    Private _nv_StreetName As String
    Private _nv_FlatNumberName As String
    Private _nv_FlatAptType As String
    Private _int_SourceType As Integer
    ''' <summary>
    ''' A string, not a number, so any locale code passes through without parsing.
    ''' </summary>
    Private _nvLocaleID As String
    Private _intContactId As Integer
    Private _intOrganizationId As Integer
    Private _nv_Language As String

    ''' <summary>
    ''' Each XmlElement string is the contract with clients: renaming a property alone leaves the
    ''' XML unchanged, while editing the attribute text changes the element name and breaks existing
    ''' senders.
    ''' </summary>
    <XmlElement("nv_Language")> _
    Public Property nv_Language() As String
        Get
            Return _nv_Language
        End Get
        Set(value As String)
            _nv_Language = value
        End Set
    End Property

    ''' <summary>
    ''' intOrganizationId ends in a lower-case d, unlike intAttendantID and intTicketID here;
    ''' element names are case-sensitive, so a client must match each spelling exactly.
    ''' </summary>
    <XmlElement("intOrganizationId")> _
    Public Property intOrganizationId() As Integer
        Get
            Return _intOrganizationId
        End Get
        Set(value As Integer)
            _intOrganizationId = value
        End Set
    End Property
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(value As Integer)
            _intTicketID = value
        End Set
    End Property
    <XmlElement("intContactCategoryID")> _
    Public Property intContactCategoryID() As Integer
        Get
            Return _intContactCategoryID
        End Get
        Set(value As Integer)
            _intContactCategoryID = value
        End Set
    End Property
    ''' <summary>
    ''' Name fields are plain strings with no trimming or length limit, so whitespace and empty
    ''' values stay exactly as received.
    ''' </summary>
    <XmlElement("nvSalutation")> _
    Public Property nvSalutation() As String
        Get
            Return _nvSalutation
        End Get
        Set(value As String)
            _nvSalutation = value
        End Set
    End Property
    <XmlElement("nvFirstName")> _
    Public Property nvFirstName() As String
        Get
            Return _nvFirstName
        End Get
        Set(value As String)
            _nvFirstName = value
        End Set
    End Property
    <XmlElement("nvSurName")> _
    Public Property nvSurName() As String
        Get
            Return _nvSurName
        End Get
        Set(value As String)
            _nvSurName = value
        End Set
    End Property
    <XmlElement("nvAddressLine1")> _
    Public Property nvAddressLine1() As String
        Get
            Return _nvAddressLine1
        End Get
        Set(value As String)
            _nvAddressLine1 = value
        End Set
    End Property
    <XmlElement("nvAddressLine2")> _
    Public Property nvAddressLine2() As String
        Get
            Return _nvAddressLine2
        End Get
        Set(value As String)
            _nvAddressLine2 = value
        End Set
    End Property
    <XmlElement("nvAddressLine3")> _
    Public Property nvAddressLine3() As String
        Get
            Return _nvAddressLine3
        End Get
        Set(value As String)
            _nvAddressLine3 = value
        End Set
    End Property
    <XmlElement("nvAddressLine4")> _
    Public Property nvAddressLine4() As String
        Get
            Return _nvAddressLine4
        End Get
        Set(value As String)
            _nvAddressLine4 = value
        End Set
    End Property
    <XmlElement("nvAddressLine5")> _
    Public Property nvAddressLine5() As String
        Get
            Return _nvAddressLine5
        End Get
        Set(value As String)
            _nvAddressLine5 = value
        End Set
    End Property
    <XmlElement("nvPostCode")> _
    Public Property nvPostCode() As String
        Get
            Return _nvPostCode
        End Get
        Set(value As String)
            _nvPostCode = value
        End Set
    End Property
    <XmlElement("nvCountry")> _
    Public Property nvCountry() As String
        Get
            Return _nvCountry
        End Get
        Set(value As String)
            _nvCountry = value
        End Set
    End Property

    <XmlElement("nvEmail")> _
    Public Property nvEmail() As String
        Get
            Return _nvEmail
        End Get
        Set(value As String)
            _nvEmail = value
        End Set
    End Property
    <XmlElement("nvPhoneNo")> _
    Public Property nvPhoneNo() As String
        Get
            Return _nvPhoneNo
        End Get
        Set(value As String)
            _nvPhoneNo = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes _nvmobileNo; the differently cased field and property are linked only by
    ''' this code, not by name matching.
    ''' </summary>
    <XmlElement("nvMobileNo")> _
    Public Property nvMobileNo() As String
        Get
            Return _nvmobileNo
        End Get
        Set(value As String)
            _nvmobileNo = value
        End Set
    End Property
    <XmlElement("nvComment")> _
    Public Property nvComment() As String
        Get
            Return _nvComment
        End Get
        Set(value As String)
            _nvComment = value
        End Set
    End Property
    ''' <summary>
    ''' ntxtNotes and nvComment are separate elements and are never merged here; a value sent in one
    ''' does not appear in the other.
    ''' </summary>
    <XmlElement("ntxtNotes")> _
    Public Property ntxtNotes() As String
        Get
            Return _ntxtNotes
        End Get
        Set(value As String)
            _ntxtNotes = value
        End Set
    End Property

    ''' <summary>
    ''' Business name and personal names are independent; nothing requires one or the other to be
    ''' present.
    ''' </summary>
    <XmlElement("nv_BusinessName")> _
    Public Property nv_BusinessName() As String
        Get
            Return _nv_BusinessName
        End Get
        Set(value As String)
            _nv_BusinessName = value
        End Set
    End Property
    ''' <summary>
    ''' Structured address parts (house number or name, street, flat number or name, flat type) are
    ''' each stored verbatim.
    ''' </summary>
    <XmlElement("nv_HouseNumberName")> _
    Public Property nv_HouseNumberName() As String
        Get
            Return _nv_HouseNumberName
        End Get
        Set(value As String)
            _nv_HouseNumberName = value
        End Set
    End Property


    <XmlElement("nv_StreetName")> _
    Public Property nv_StreetName() As String
        Get
            Return _nv_StreetName
        End Get
        Set(value As String)
            _nv_StreetName = value
        End Set
    End Property
    <XmlElement("nv_FlatNumberName")> _
    Public Property nv_FlatNumberName() As String
        Get
            Return _nv_FlatNumberName
        End Get
        Set(value As String)
            _nv_FlatNumberName = value
        End Set
    End Property
    <XmlElement("nv_FlatAptType")> _
    Public Property nv_FlatAptType() As String
        Get
            Return _nv_FlatAptType
        End Get
        Set(value As String)
            _nv_FlatAptType = value
        End Set
    End Property
    ''' <summary>
    ''' A numeric source code with no range check; an omitted element reads as 0.
    ''' </summary>
    <XmlElement("int_SourceType")> _
    Public Property int_SourceType() As Integer
        Get
            Return _int_SourceType
        End Get
        Set(value As Integer)
            _int_SourceType = value
        End Set
    End Property
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(value As String)
            _nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' Spelled intContactId here but intContactID in the request class below; XML matching is
    ''' case-sensitive, so the two messages are not built the same way.
    ''' </summary>
    <XmlElement("intContactId")> _
    Public Property intContactId() As Integer
        Get
            Return _intContactId
        End Get
        Set(value As Integer)
            _intContactId = value
        End Set
    End Property


End Class
#End Region

''' <summary>
''' Exposes one SOAP operation that hands the request to BO_Ticket, runs it, and turns either its
''' reported outcome or a caught exception into a two-field response. The Basic Profile 1.1 binding
''' makes ASMX check the service description against that profile.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Set PCN to Alternate Stage.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class SetPCNToAlternateStage
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' objRequest is not checked for Nothing or for missing fields here before being handed over.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Set PCN To Alternate Stage. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function SetPCNToAlternateStage(ByVal objRequest As SetPCNToAlternateStageRequestInfo) As SetPCNToAlternateStageResponseInfo

        ' Created before any work so that every return path below, success or caught exception,
        ' has an object to fill.
        Dim ObjResponse As New SetPCNToAlternateStageResponseInfo
        Dim ObjTicket As New BO_Ticket
        With ObjTicket
            ' The business call takes no arguments, so the request is handed over through this
            ' property and must be set first; this assignment and the construction above sit
            ' outside the Try, so a failure there reaches the client as a SOAP fault rather than
            ' as ErrorCode and ErrorMessage.
            .SetPCNToAlternateStageRequestInfo = objRequest
            Try
                ' The casing differs from the web method's name, but VB is case-insensitive, so
                ' this resolves to ObjTicket's method.
                .SetPCNToALternateStage()
                ' The outcome is read back from the business object's response property after the
                ' call; if that property were Nothing, the access throws and the Catch below
                ' reports it instead.
                ObjResponse.ErrorCode = ObjTicket.SetPCNToAlternateStageResponseInfo.ErrorCode
                ObjResponse.ErrorMessage = ObjTicket.SetPCNToAlternateStageResponseInfo.ErrorMessage
            Catch ex As Exception
                ' In a VB Catch block Err is populated from the caught exception, so its number
                ' becomes the code; assigning that Integer to the String property converts it to
                ' text, for example 5 becomes "5".
                ObjResponse.ErrorCode = Err.Number()
                ObjResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' Only drops the local reference; the response already holds its own copies of the two
        ' strings, so it does not depend on the business object afterwards.
        ObjTicket = Nothing
        Return ObjResponse
    End Function

End Class

''' <summary>
''' Carries the inputs for the stage operation run by the service above: ticket and attendant IDs,
''' current and next stage, event type and description, status, operation and message IDs, money
''' amounts, flags, and owner name and address. It performs no validation; absent Integer, Decimal
''' and Boolean elements arrive as 0 or False and absent strings as Nothing.
''' </summary>
<XmlRoot("SetPCNToAlternateStageRequestInfo")> _
Public Class SetPCNToAlternateStageRequestInfo

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' Held as a String but exposed only as an Integer through intStageID, so the wire type is an
    ''' integer and the text form never leaves the class.
    ''' </summary>
    Private _intStageID As String
    ''' <summary>
    ''' DateTime fields default to DateTime.MinValue when their elements are missing, and no time
    ''' zone conversion is done here.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _nvStatus As String
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _intNextStageID As Integer
    ''' <summary>
    ''' Boolean flags are False unless the sender includes them as true, so a client that omits
    ''' bitSaveStageID, bitPayment, bitClearAdjustCharge or bitCloseOnZeroBalance gets False for
    ''' each.
    ''' </summary>
    Private _bitSaveStageID As Boolean
    Private _bitPayment As Boolean
    Private _intOperationId As Integer
    Private _nvMessageID As String
    Private _nvLocaleID As String
    Private _nvOperation As String
    Private _bitClearAdjustCharge As Boolean
    Private _dtNextStageDate As Date
    ''' <summary>
    ''' Money is held as Decimal, so an amount like 0.10 is exact and serializes as xs:decimal.
    ''' </summary>
    Private _monBalance As Decimal
    Private _monAmount As Decimal
    Private _nvOwnerName As String
    Private _nvOwnerAddress1 As String
    Private _nvOwnerAddress2 As String
    Private _nvOwnerAddress3 As String
    Private _nvOwnerAddress4 As String
    Private _nvOwnerAddress5 As String
    Private _intContactID As Integer
    ''' <summary>
    ''' Declared Decimal despite its nv prefix; the element carries a decimal number, not text.
    ''' </summary>
    Private _nvCode12Charge As Decimal
    Private _bitCloseOnZeroBalance As Boolean
    Private _nvDesc As String


    ''' <summary>
    ''' The element is intAttendantId with a lower-case d here, while AddContactRequestInfo uses
    ''' intAttendantID; XML names are case-sensitive, so each message must be built with its own
    ''' spelling.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(value As Integer)
            _intTicketID = value
        End Set
    End Property

    ''' <summary>
    ''' Converts on each access: setting 7 stores "7" and reading converts it back to 7. If the
    ''' property was never set, the field is Nothing, which VB converts to 0.
    ''' </summary>
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return CType(_intStageID, Integer)
        End Get
        Set(value As Integer)
            _intStageID = CType(value, String)
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(value As String)
            _strNotes = value
        End Set
    End Property
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(value As Integer)
            _intReasonID = value
        End Set
    End Property
    <XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(value As String)
            _nvStatus = value
        End Set
    End Property

    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(value As Integer)
            _intEventTypeID = value
        End Set
    End Property
    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(value As Integer)
            _intEventDescID = value
        End Set
    End Property
    ''' <summary>
    ''' intNextStageID is backed by a true Integer field, unlike intStageID, so it needs no
    ''' conversion.
    ''' </summary>
    <XmlElement("intNextStageID")> _
    Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(value As Integer)
            _intNextStageID = value
        End Set
    End Property
    <XmlElement("bitSaveStageID")> _
    Public Property bitSaveStageID() As Boolean
        Get
            Return _bitSaveStageID
        End Get
        Set(value As Boolean)
            _bitSaveStageID = value
        End Set
    End Property
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(value As Boolean)
            _bitPayment = value
        End Set
    End Property
    ''' <summary>
    ''' Operation and message IDs pass through unchanged; no uniqueness or format check happens
    ''' here.
    ''' </summary>
    <XmlElement("intOperationId")> _
    Public Property intOperationId() As Integer
        Get
            Return _intOperationId
        End Get
        Set(value As Integer)
            _intOperationId = value
        End Set
    End Property
    <XmlElement("nvMessageID")> _
    Public Property nvMessageID() As String
        Get
            Return _nvMessageID
        End Get
        Set(value As String)
            _nvMessageID = value
        End Set
    End Property
    <XmlElement("nvOperation")> _
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(value As String)
            _nvOperation = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is declared as Date, which is VB's name for System.DateTime, so no
    ''' conversion happens here.
    ''' </summary>
    <XmlElement("dtNextStageDate")> _
    Public Property dtNextStageDate() As DateTime
        Get
            Return _dtNextStageDate
        End Get
        Set(value As DateTime)
            _dtNextStageDate = value
        End Set
    End Property

    ''' <summary>
    ''' Neither amount is range-checked; negative values are kept as sent.
    ''' </summary>
    <XmlElement("monBalance")> _
    Public Property monBalance() As Decimal
        Get
            Return _monBalance
        End Get
        Set(value As Decimal)
            _monBalance = value
        End Set
    End Property
    <XmlElement("monAmount")> _
    Public Property monAmount() As Decimal
        Get
            Return _monAmount
        End Get
        Set(value As Decimal)
            _monAmount = value
        End Set
    End Property
    ''' <summary>
    ''' Owner name and five address lines are kept verbatim and are separate from the contact ID
    ''' below.
    ''' </summary>
    <XmlElement("nvOwnerName")> _
    Public Property nvOwnerName() As String
        Get
            Return _nvOwnerName
        End Get
        Set(value As String)
            _nvOwnerName = value
        End Set
    End Property
    <XmlElement("nvOwnerAddress1")> _
    Public Property nvOwnerAddress1() As String
        Get
            Return _nvOwnerAddress1
        End Get
        Set(value As String)
            _nvOwnerAddress1 = value
        End Set
    End Property
    <XmlElement("nvOwnerAddress2")> _
    Public Property nvOwnerAddress2() As String
        Get
            Return _nvOwnerAddress2
        End Get
        Set(value As String)
            _nvOwnerAddress2 = value
        End Set
    End Property
    <XmlElement("nvOwnerAddress3")> _
    Public Property nvOwnerAddress3() As String
        Get
            Return _nvOwnerAddress3
        End Get
        Set(value As String)
            _nvOwnerAddress3 = value
        End Set
    End Property
    <XmlElement("nvOwnerAddress4")> _
    Public Property nvOwnerAddress4() As String
        Get
            Return _nvOwnerAddress4
        End Get
        Set(value As String)
            _nvOwnerAddress4 = value
        End Set
    End Property
    <XmlElement("nvOwnerAddress5")> _
    Public Property nvOwnerAddress5() As String
        Get
            Return _nvOwnerAddress5
        End Get
        Set(value As String)
            _nvOwnerAddress5 = value
        End Set
    End Property
    <XmlElement("intContactID")> _
    Public Property intContactID() As Integer
        Get
            Return _intContactID
        End Get
        Set(value As Integer)
            _intContactID = value
        End Set
    End Property
    <XmlElement("bitClearAdjustCharge")> _
    Public Property bitClearAdjustCharge() As Boolean
        Get
            Return _bitClearAdjustCharge
        End Get
        Set(value As Boolean)
            _bitClearAdjustCharge = value
        End Set
    End Property
    <XmlElement("nvCode12Charge")> _
    Public Property nvCode12Charge() As Decimal
        Get
            Return _nvCode12Charge
        End Get
        Set(value As Decimal)
            _nvCode12Charge = value
        End Set
    End Property

    <XmlElement("bitCloseOnZeroBalance")> _
    Public Property bitCloseOnZeroBalance() As Boolean
        Get
            Return _bitCloseOnZeroBalance
        End Get
        Set(value As Boolean)
            _bitCloseOnZeroBalance = value
        End Set
    End Property

    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(value As String)
            _nvLocaleID = value
        End Set
    End Property

    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(value As String)
            _nvDesc = value
        End Set
    End Property


End Class

''' <summary>
''' Outcome message of just two strings; the service fills them from the business object or from a
''' caught exception, and gives no value a success meaning itself.
''' </summary>
<XmlRoot("SetPCNToAlternateStageResponseInfo")> _
Public Class SetPCNToAlternateStageResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
