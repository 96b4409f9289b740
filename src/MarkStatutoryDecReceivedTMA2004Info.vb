Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' Request data for marking a statutory declaration as received; each property maps to an XML
''' element. The element intAttendantId keeps that casing in XML although its field is
''' _intAttendantID.
''' </summary>
<XmlRoot("MarkStatutoryDecReceivedTMA2004RequestInfo")> Public Class MarkStatutoryDecReceivedTMA2004RequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' The field is a String while intStageID exposes an Integer, so the property converts
    ''' implicitly in both directions: setting 3 stores "3", and reading it converts "3" back to 3.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As Date
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _bitOutOfTime As Boolean
    Private _intUserAssignedTo As Integer
    ''' <summary>
    ''' Both amounts travel as text, so this class does no numeric parsing or rounding on them.
    ''' </summary>
    Private _monAmountOwned As String
    Private _monAmountPaid As String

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

    ''' <summary>
    ''' A conversion happens on every get and set because the backing field is a String.
    ''' </summary>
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
    ''' Date is not nullable, so an omitted element leaves the default Date value rather than an
    ''' empty one.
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

    ''' <summary>
    ''' Serialized as true or false; an omitted element means False.
    ''' </summary>
    <XmlElement("bitOutOfTime")>
    Public Property bitOutOfTime() As Boolean
        Get
            Return _bitOutOfTime
        End Get
        Set(ByVal value As Boolean)
            _bitOutOfTime = value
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

    <XmlElement("monAmountOwned")>
    Public Property monAmountOwned() As String
        Get
            Return _monAmountOwned
        End Get
        Set(ByVal value As String)
            _monAmountOwned = value
        End Set
    End Property

    <XmlElement("monAmountPaid")>
    Public Property monAmountPaid() As String
        Get
            Return _monAmountPaid
        End Get
        Set(ByVal value As String)
            _monAmountPaid = value
        End Set
    End Property

End Class

''' <summary>
''' Has no constructor, so both fields stay Nothing until set. The web method assigns both, either
''' from the business object or from the caught exception.
''' </summary>
<XmlRoot("MarkStatutoryDecReceivedTMA2004ResponseInfo")> Public Class MarkStatutoryDecReceivedTMA2004ResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
