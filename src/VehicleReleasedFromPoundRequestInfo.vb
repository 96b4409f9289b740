Imports System.Xml.Serialization

''' <summary>
''' XmlSerializer uses this root name when the object is the document root. It matches the class
''' name.
''' </summary>
<XmlRoot("VehicleReleasedFromPoundRequestInfo")>
Public Class VehicleReleasedFromPoundRequestInfo

    'extra attributes  for intake ticket from web service
    Dim _intAttendantID As Integer
    Dim _intTicketID As Integer
    Dim _intStageID As String
    Dim _nvStatus As String
    Dim _nvDesc As String
    Dim _intEventTypeID As Integer
    Dim _intEventDescID As Integer
    Dim _intNextStageID As Integer
    ''' <summary>
    ''' Boolean elements are read as "true"/"false" or "1"/"0". A missing element leaves the field
    ''' False.
    ''' </summary>
    Dim _bitSaveStageID As Boolean
    Dim _bitPayment As Boolean
    ''' <summary>
    ''' The operation is carried twice, as the integer intOperationId and the string nvOperation.
    ''' Both are passed through unchanged, and a caller that omits one gets 0 or Nothing for it.
    ''' </summary>
    Dim _intOperationId As Integer
    ''' <summary>
    ''' Element name nvLocaleID, with a capital D. XML names are case-sensitive, so "nvLocaleId"
    ''' would not fill this field.
    ''' </summary>
    Dim _nvLocaleID As String
    Dim _nvOperation As String
    ''' <summary>
    ''' Missing integer elements such as this one deserialize to 0.
    ''' </summary>
    Dim _intNextClampRemStage As Integer
    ''' <summary>
    ''' If the element is absent, this field stays at Date.MinValue. Values are exchanged as
    ''' xs:dateTime text.
    ''' </summary>
    Dim _dtEventDateTime As Date
    Dim _strNotes As String
    Dim _intReasonID As Integer

    ''' <summary>
    ''' The XmlElement strings fix the wire names. Renaming a property keeps the contract, but
    ''' editing a string breaks existing callers.
    ''' </summary>
    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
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


    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <XmlElement("nvStatus")>
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property

    <XmlElement("nvDesc")>
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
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

    <XmlElement("intNextStageID")>
    Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal value As Integer)
            _intNextStageID = value
        End Set
    End Property

    ''' <summary>
    ''' Read from "true"/"false" or "1"/"0". It is False when the element is absent.
    ''' </summary>
    <XmlElement("bitSaveStageID")>
    Public Property bitSaveStageID() As Boolean
        Get
            Return _bitSaveStageID
        End Get
        Set(ByVal value As Boolean)
            _bitSaveStageID = value
        End Set
    End Property

    <XmlElement("bitPayment")>
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property


    <XmlElement("intOperationId")>
    Public Property intOperationId() As Integer
        Get
            Return _intOperationId
        End Get
        Set(ByVal value As Integer)
            _intOperationId = value
        End Set
    End Property



    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property


    <XmlElement("nvOperation")>
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal value As String)
            _nvOperation = value
        End Set
    End Property

    ''' <summary>
    ''' Integer element that is 0 when the caller omits it.
    ''' </summary>
    <XmlElement("intNextClampRemStage")>
    Public Property intNextClampRemStage() As Integer
        Get
            Return _intNextClampRemStage
        End Get
        Set(ByVal value As Integer)
            _intNextClampRemStage = value
        End Set
    End Property

    'vehicle released from pound
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    'vehicle released from pound
    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            ' Nothing when the caller omits the element, rather than an empty string.
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    'vehicle released from pound
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

End Class
