Imports System.Xml.Serialization

''' <summary>
''' XmlSerializer uses this root name when the object is the document root. It matches the class
''' name.
''' </summary>
<XmlRoot("SuspendedPaymentRequestInfo")>
Public Class SuspendedPaymentRequestInfo


    'extra attributes  for Associate Suspended Payment on a Ticket
    Dim _intAttendantID As Integer
    Dim _intTicketID As Integer
    ''' <summary>
    ''' User the item is assigned to. It is separate from the attendant id, so the request carries
    ''' two user ids.
    ''' </summary>
    Dim _intUserAssignedTo As Integer
    Dim _intStageID As String
    Dim _dtEventDateTime As Date
    Dim _strNotes As String
    Dim _intReasonID As Integer
    ''' <summary>
    ''' Identifies the suspense entry being linked to the ticket. It is 0 if the element is omitted.
    ''' </summary>
    Dim _intSuspenseID As Integer
    ''' <summary>
    ''' The owed and paid-to-date amounts are strings meant for display and are not parsed here. Any
    ''' currency symbol or grouping stays as the caller sent it.
    ''' </summary>
    Dim _monAmountOwedDisplay As String
    Dim _monAmountPaidToDateDisplay As String
    ''' <summary>
    ''' The only numeric amount in the request, carried as a Double.
    ''' </summary>
    Dim _mon_AmountEntered As Double
    Dim _nvLocaleId As String


    ''' <summary>
    ''' Element names are case-sensitive. This one is nvLocaleId, while the pound-release request
    ''' uses nvLocaleID, so each caller must match its own request's casing.
    ''' </summary>
    <XmlElement("nvLocaleId")>
    Public Property nvLocaleId() As String
        Get
            Return _nvLocaleId
        End Get
        Set(ByVal value As String)
            _nvLocaleId = value
        End Set
    End Property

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

    <XmlElement("intUserAssignedTo")>
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intUserAssignedTo = value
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

    ''' <summary>
    ''' Exchanged as xs:dateTime text. If the element is missing, the field stays at Date.MinValue.
    ''' </summary>
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    <XmlElement("intSuspenseID")>
    Public Property intSuspenseID() As Integer
        Get
            Return _intSuspenseID
        End Get
        Set(ByVal value As Integer)
            _intSuspenseID = value
        End Set
    End Property

    <XmlElement("monAmountOwedDisplay")>
    Public Property monAmountOwedDisplay() As String
        Get
            Return _monAmountOwedDisplay
        End Get
        Set(ByVal value As String)
            _monAmountOwedDisplay = value
        End Set
    End Property

    <XmlElement("monAmountPaidToDateDisplay")>
    Public Property monAmountPaidToDateDisplay() As String
        Get
            Return _monAmountPaidToDateDisplay
        End Get
        Set(ByVal value As String)
            _monAmountPaidToDateDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer reads doubles in invariant format, so 12.5 must arrive as "12.5", not "12,5".
    ''' </summary>
    <XmlElement("mon_AmountEntered")>
    Public Property mon_AmountEntered() As Double
        Get
            Return _mon_AmountEntered
        End Get
        Set(ByVal value As Double)
            _mon_AmountEntered = value
        End Set
    End Property

End Class
