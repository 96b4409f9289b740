' Defines the XML-serializable input for the owner-address change service: ticket and attendant
' identifiers, event time, stage and reason, notes, the new name, five address lines, postcode and
' country, and the old details. Each property only stores and returns its backing field, with no
' validation, and each XmlElement name equals the property name, so callers must use exactly these
' element names. XmlSerializer fills only the elements present, so anything omitted stays at 0 for
' integers, DateTime.MinValue for the date and Nothing for strings.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Services.Description

<XmlRoot("ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo")> _
Public Class ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo

    ''' <summary>
    ''' An absent intTicketID element leaves 0, and this class passes that on to the BO without
    ''' rejecting it.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    ''' <summary>
    ''' XmlSerializer reads and writes this value as xs:dateTime text. An absent element leaves
    ''' DateTime.MinValue.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    Private _intStageID As Integer
    Private _intReasonID As Integer
    Private _strNewName As String
    ''' <summary>
    ''' The address lines, postcode and country are independent strings. None is required, trimmed
    ''' or checked here, so blank or Nothing values reach the BO exactly as received.
    ''' </summary>
    Private _strNewAddress1 As String
    Private _strNewAddress2 As String
    Private _strNewAddress3 As String
    Private _strNewAddress4 As String
    Private _strNewAddress5 As String
    Private _strNewPostcode As String
    Private _strNewCountry As String
    ''' <summary>
    ''' The old details are held as a single string, so they are kept in whatever form the caller
    ''' sends.
    ''' </summary>
    Private _strOldDetails As String

    <XmlElement("strOldDetails")> _
    Public Property strOldDetails() As String
        Get
            Return Me._strOldDetails
        End Get
        Set(ByVal Value As String)
            Me._strOldDetails = Value
        End Set
    End Property
    <XmlElement("strNewCountry")> _
    Public Property strNewCountry() As String
        Get

            Return Me._strNewCountry
        End Get
        Set(ByVal Value As String)
            Me._strNewCountry = Value
        End Set
    End Property
    <XmlElement("strNewPostcode")> _
    Public Property strNewPostcode() As String
        Get

            Return Me._strNewPostcode
        End Get
        Set(ByVal Value As String)
            Me._strNewPostcode = Value
        End Set
    End Property
    <XmlElement("strNewAddress5")> _
    Public Property strNewAddress5() As String
        Get

            Return Me._strNewAddress5
        End Get
        Set(ByVal Value As String)
            Me._strNewAddress5 = Value
        End Set
    End Property
    <XmlElement("strNewAddress4")> _
    Public Property strNewAddress4() As String
        Get

            Return Me._strNewAddress4
        End Get
        Set(ByVal Value As String)
            Me._strNewAddress4 = Value
        End Set
    End Property
    <XmlElement("strNewAddress3")> _
    Public Property strNewAddress3() As String
        Get

            Return Me._strNewAddress3
        End Get
        Set(ByVal Value As String)
            Me._strNewAddress3 = Value
        End Set
    End Property
    <XmlElement("strNewAddress2")> _
    Public Property strNewAddress2() As String
        Get

            Return Me._strNewAddress2
        End Get
        Set(ByVal Value As String)
            Me._strNewAddress2 = Value
        End Set
    End Property
    <XmlElement("strNewAddress1")> _
    Public Property strNewAddress1() As String
        Get

            Return Me._strNewAddress1
        End Get
        Set(ByVal Value As String)
            Me._strNewAddress1 = Value
        End Set
    End Property
    <XmlElement("strNewName")> _
    Public Property strNewName() As String
        Get

            Return Me._strNewName
        End Get
        Set(ByVal Value As String)
            Me._strNewName = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer elements must carry whole-number text. A non-numeric value makes XmlSerializer fail
    ''' while reading the request, before the service method runs.
    ''' </summary>
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set(ByVal Value As Integer)
            Me._intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set(ByVal Value As Integer)
            Me._intAttendantID = Value
        End Set
    End Property

    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set(ByVal Value As String)
            Me._strNotes = Value
        End Set
    End Property
    ''' <summary>
    ''' The event time is supplied by the caller; nothing in this class fills it in or checks it
    ''' against the current time.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return Me._dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            Me._dtEventDateTime = Value
        End Set
    End Property
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set(ByVal Value As Integer)
            Me._intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' The reason and stage identifiers are plain integers, and their allowed values are not
    ''' checked here.
    ''' </summary>
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set(ByVal Value As Integer)
            Me._intReasonID = Value
        End Set
    End Property
End Class
