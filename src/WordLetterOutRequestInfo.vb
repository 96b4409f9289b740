' Defines the XML shape of the Word Letter Out request under the root WordLetterOutRequestInfo. It
' covers ticket, stage, event, reason and assignment values, a correspondence name and address,
' stored data with its file name and MIME type numbers, and a group of flags. Each property maps
' to one element. Absent elements leave Integers at 0, Booleans at False, the Date at
' Date.MinValue and Strings at Nothing.
Imports System.Xml.Serialization

<XmlRoot("WordLetterOutRequestInfo")> Public Class WordLetterOutRequestInfo
    ''' <summary>
    ''' The serializer reads and writes only the public properties under their XmlElement names, so
    ''' the private fields and their order play no part in the XML.
    ''' </summary>
    Private _intOperationID As Integer
    Private _intTicketID As Integer
    Private _intAttendantId As Integer
    Private _dtEventDateTime As Date
    Private _intStageId As Integer
    Private _ntxtEventNotes As String
    Private _nvCorrespondenceName As String
    Private _nvCorrespondenceAddr1 As String
    Private _nvCorrespondenceAddr2 As String
    Private _nvCorrespondenceAddr3 As String
    Private _nvCorrespondenceAddr4 As String
    Private _nvCorrespondenceAddr5 As String
    Private _nvCorrespondencePostCode As String
    Private _intReasonID As Integer
    Private _intAssignedTo As Integer
    Private _intStoredMIMEType As Integer
    Private _intOutputMIMEType As Integer
    Private _VBStoredData As String
    Private _nvOriginalFileName As String
    Private _bitAddress As Boolean
    Private _nvStatusType As String
    Private _nvDescCol As String
    Private _bitPayment As Boolean
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _intNextStage As Integer
    Private _bitSaveStage As Boolean
    Private _nvEventDateTime As String
    Private _nvOperation As String
    Private _bitAdjustedCharge As Boolean
    Private _nvMessageID As String
    Private _nvLocaleID As String
    Private _intOrganisationID As Integer


    ''' <summary>
    ''' Declared with Dim, which at class level makes the field Private like the others.
    ''' </summary>
    Dim _nvCorrespondenceCountry As String

    ''' <summary>
    ''' The event time arrives in two forms, this text element and the Date element dtEventDateTime;
    ''' each is bound separately, and neither is derived from the other here.
    ''' </summary>
    <XmlElement("nvEventDateTime")> Public Property nvEventDateTime() As String
        Get
            nvEventDateTime = _nvEventDateTime
        End Get
        Set(ByVal value As String)
            _nvEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean elements take the XML schema forms true, false, 1 or 0; other text makes the request
    ''' fail to deserialize.
    ''' </summary>
    <XmlElement("bitSaveStage")> Public Property bitSaveStage() As Boolean
        Get
            bitSaveStage = _bitSaveStage
        End Get
        Set(ByVal value As Boolean)
            _bitSaveStage = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer value carried as-is; this class does not check the number against anything.
    ''' </summary>
    <XmlElement("intNextStage")> Public Property intNextStage() As Integer
        Get
            intNextStage = _intNextStage
        End Get
        Set(ByVal value As Integer)
            _intNextStage = value
        End Set
    End Property

    ''' <summary>
    ''' intEventDescID and intEventTypeID are two separate Integer elements, and both default to 0
    ''' when absent.
    ''' </summary>
    <XmlElement("intEventDescID")> Public Property intEventDescID() As Integer
        Get
            intEventDescID = _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property
    <XmlElement("intEventTypeID")> Public Property intEventTypeID() As Integer
        Get
            intEventTypeID = _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' False when the element is absent, so omitting it reads the same as sending false.
    ''' </summary>
    <XmlElement("bitPayment")> Public Property bitPayment() As Boolean
        Get
            bitPayment = _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property

    ''' <summary>
    ''' Plain text elements; an empty element deserializes to an empty string, while a missing one
    ''' leaves Nothing.
    ''' </summary>
    <XmlElement("nvDescCol")> Public Property nvDescCol() As String

        Get
            nvDescCol = _nvDescCol
        End Get
        Set(ByVal value As String)
            _nvDescCol = value
        End Set
    End Property
    <XmlElement("nvStatusType")> Public Property nvStatusType() As String

        Get
            nvStatusType = _nvStatusType
        End Get
        Set(ByVal value As String)
            _nvStatusType = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer element; when absent, it reads 0, the same as an explicit 0.
    ''' </summary>
    <XmlElement("intAssignedTo")> Public Property intAssignedTo() As Integer
        Get
            intAssignedTo = _intAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intAssignedTo = value
        End Set
    End Property

    ''' <summary>
    ''' intOperationID and nvOperation are separate elements, one Integer and one text, and are
    ''' bound independently.
    ''' </summary>
    <XmlElement("intOperationID")> Public Property intOperationID() As Integer
        Get
            intOperationID = _intOperationID
        End Get
        Set(ByVal value As Integer)
            _intOperationID = value
        End Set
    End Property

    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property


    ''' <summary>
    ''' Spelled intAttendantId in the XML, matching the put-on-hold and stat dec requests but not
    ''' intAttendantID in the Mark notice request.
    ''' </summary>
    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
        Get
            intAttendantId = _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property

    ''' <summary>
    ''' Parsed from an xsd:dateTime string; a value the serializer cannot parse makes the request
    ''' fail to deserialize.
    ''' </summary>
    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            intStageID = _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property


    ''' <summary>
    ''' Event notes as text under the element ntxtEventNotes; the other requests in this service
    ''' name their notes element strNotes.
    ''' </summary>
    <XmlElement("ntxtEventNotes")> Public Property ntxtEventNotes() As String
        Get
            ntxtEventNotes = _ntxtEventNotes
        End Get
        Set(ByVal value As String)
            _ntxtEventNotes = value
        End Set
    End Property

    ''' <summary>
    ''' The correspondence name, five address lines, post code and country are each an independent
    ''' text element; this class neither requires nor combines any of them.
    ''' </summary>
    <XmlElement("nvCorrespondenceName")> Public Property nvCorrespondenceName() As String
        Get
            nvCorrespondenceName = _nvCorrespondenceName
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceName = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr1")> Public Property nvCorrespondenceAddr1() As String
        Get
            nvCorrespondenceAddr1 = _nvCorrespondenceAddr1
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr1 = value
        End Set
    End Property

    <XmlElement("nvCorrespondenceAddr2")> Public Property nvCorrespondenceAddr2() As String
        Get
            nvCorrespondenceAddr2 = _nvCorrespondenceAddr2
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr2 = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr3")> Public Property nvCorrespondenceAddr3() As String
        Get
            nvCorrespondenceAddr3 = _nvCorrespondenceAddr3
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr3 = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr4")> Public Property nvCorrespondenceAddr4() As String
        Get
            nvCorrespondenceAddr4 = _nvCorrespondenceAddr4
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr4 = value
        End Set
    End Property
    <XmlElement("nvCorrespondenceAddr5")> Public Property nvCorrespondenceAddr5() As String
        Get
            nvCorrespondenceAddr5 = _nvCorrespondenceAddr5
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr5 = value
        End Set
    End Property

    <XmlElement("nvCorrespondencePostCode")> Public Property nvCorrespondencePostCode() As String
        Get
            nvCorrespondencePostCode = _nvCorrespondencePostCode
        End Get
        Set(ByVal value As String)
            _nvCorrespondencePostCode = value
        End Set
    End Property



    <XmlElement("intReasonID")> Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
    ''' <summary>
    ''' The file name, the stored data and the two MIME type numbers travel together in the request;
    ''' the class does not check them against each other.
    ''' </summary>
    <XmlElement("nvOriginalFileName")> Public Property nvOriginalFileName() As String

        Get
            nvOriginalFileName = _nvOriginalFileName
        End Get
        Set(ByVal value As String)
            _nvOriginalFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Held as a String and returned exactly as set; this getter uses Return where the others
    ''' assign to the property name, with the same effect.
    ''' </summary>
    <XmlElement("VBStoredData")> Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(value As String)
            _VBStoredData = value
        End Set
    End Property


    ''' <summary>
    ''' intStoredMIMEType and intOutputMIMEType are separate numbers, so one request can carry
    ''' different values for the stored and output forms.
    ''' </summary>
    <XmlElement("intStoredMIMEType")> Public Property intStoredMIMEType() As Integer

        Get
            intStoredMIMEType = _intStoredMIMEType
        End Get
        Set(ByVal value As Integer)
            _intStoredMIMEType = value
        End Set
    End Property

    <XmlElement("intOutputMIMEType")> Public Property intOutputMIMEType() As Integer
        Get
            intOutputMIMEType = _intOutputMIMEType
        End Get
        Set(ByVal value As Integer)
            _intOutputMIMEType = value
        End Set
    End Property
    ''' <summary>
    ''' bitAddress is independent of the address text elements; setting it does not fill or clear
    ''' them in this class.
    ''' </summary>
    <XmlElement("bitAddress")> Public Property bitAddress() As Boolean
        Get
            bitAddress = _bitAddress
        End Get
        Set(ByVal value As Boolean)
            _bitAddress = value
        End Set
    End Property
    <XmlElement("nvOperation")> Public Property nvOperation() As String
        Get
            nvOperation = _nvOperation
        End Get
        Set(ByVal value As String)
            _nvOperation = value
        End Set
    End Property

    ''' <summary>
    ''' The XML element and property are named bitAdjustedCharges, in the plural, while the field is
    ''' _bitAdjustedCharge; callers must use the plural element name.
    ''' </summary>
    <XmlElement("bitAdjustedCharges")> Public Property bitAdjustedCharges() As Boolean
        Get
            bitAdjustedCharges = _bitAdjustedCharge
        End Get
        Set(ByVal value As Boolean)
            _bitAdjustedCharge = value
        End Set
    End Property

    ''' <summary>
    ''' nvMessageID, nvLocaleID and nvCorrespondenceCountry are text elements that stay Nothing when
    ''' the caller leaves them out.
    ''' </summary>
    <XmlElement("nvMessageID")> Public Property nvMessageID() As String
        Get
            nvMessageID = _nvMessageID
        End Get
        Set(ByVal value As String)
            _nvMessageID = value
        End Set
    End Property
    <XmlElement("nvLocaleID")> Public Property nvLocaleID() As String
        Get
            nvLocaleID = _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer element that reads 0 when absent.
    ''' </summary>
    <XmlElement("intOrganisationID")> Public Property intOrganisationID() As Integer
        Get
            intOrganisationID = _intOrganisationID
        End Get
        Set(ByVal value As Integer)
            _intOrganisationID = value
        End Set
    End Property

    <XmlElement("nvCorrespondenceCountry")> Public Property nvCorrespondenceCountry() As String
        Get
            nvCorrespondenceCountry = _nvCorrespondenceCountry
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceCountry = value
        End Set
    End Property
End Class
