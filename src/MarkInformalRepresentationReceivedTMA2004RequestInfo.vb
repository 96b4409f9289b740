' Holds the values for a request that marks an informal representation as received, in a shape
' that XmlSerializer can write to XML and read back. Each public property wraps one private field
' with no checks or conversion. Each property carries an XmlElement name equal to its own name, so
' renaming a property without keeping that name changes the XML. No member calls another, and the
' object holds no state beyond its fields.
Imports System.Xml.Serialization

''' <summary>
''' The root element name is set explicitly, so the XML keeps this name even if the class is
''' renamed. Readers of the XML must expect exactly this name.
''' </summary>
<XmlRoot("MarkInformalRepresentationReceivedTMA2004RequestInfo")> _
Public Class MarkInformalRepresentationReceivedTMA2004RequestInfo
    ''' <summary>
    ''' Integer fields start at 0 when never set, and XmlSerializer still writes them. A reader
    ''' therefore sees 0 rather than a missing element.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    ''' <summary>
    ''' String fields start as Nothing. XmlSerializer leaves out the element for a Nothing string,
    ''' and when it reads XML without that element the field stays Nothing.
    ''' </summary>
    Private _strNotes As String
    ''' <summary>
    ''' If never set, this holds Date.MinValue and is written out with that value.
    ''' </summary>
    Private _dtEventDateTime As Date
    Private _intStageID As Integer
    Private _intReasonID As Integer

    ''' <summary>
    ''' Driver name and postal address are stored exactly as given: up to five free-text address
    ''' lines, then postcode and country.
    ''' </summary>
    Private _strDriverName As String
    Private _strDriverAddress1 As String
    Private _strDriverAddress2 As String
    Private _strDriverAddress3 As String
    Private _strDriverAddress4 As String
    Private _strDriverAddress5 As String
    Private _strDriverPostcode As String
    Private _strDriverCountry As String
    Private _intUserAssignedTo As Integer

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create instances while reading
    ''' XML. Keep this one if other constructors are added.
    ''' </summary>
    Public Sub New()
    End Sub

    <XmlElement("strDriverCountry")> _
    Public Overloads Property strDriverCountry() As String
        Get
            Return _strDriverCountry
        End Get
        Set(ByVal Value As String)
            _strDriverCountry = Value
        End Set
    End Property
    <XmlElement("strDriverPostcode")> _
    Public Overloads Property strDriverPostcode() As String
        Get
            Return _strDriverPostcode
        End Get
        Set(ByVal Value As String)
            _strDriverPostcode = Value
        End Set
    End Property
    <XmlElement("strDriverAddress5")> _
    Public Overloads Property strDriverAddress5() As String
        Get
            Return _strDriverAddress5
        End Get
        Set(ByVal Value As String)
            _strDriverAddress5 = Value
        End Set
    End Property
    <XmlElement("strDriverAddress4")> _
    Public Overloads Property strDriverAddress4() As String
        Get
            Return _strDriverAddress4
        End Get
        Set(ByVal Value As String)
            _strDriverAddress4 = Value
        End Set
    End Property

    <XmlElement("strDriverAddress3")> _
    Public Overloads Property strDriverAddress3() As String
        Get
            Return _strDriverAddress3
        End Get
        Set(ByVal Value As String)
            _strDriverAddress3 = Value
        End Set
    End Property

    <XmlElement("strDriverAddress2")> _
    Public Overloads Property strDriverAddress2() As String
        Get
            Return _strDriverAddress2
        End Get
        Set(ByVal Value As String)
            _strDriverAddress2 = Value
        End Set
    End Property

    <XmlElement("strDriverAddress1")> _
    Public Overloads Property strDriverAddress1() As String
        Get
            Return _strDriverAddress1
        End Get
        Set(ByVal Value As String)
            _strDriverAddress1 = Value
        End Set
    End Property

    <XmlElement("strDriverName")> _
    Public Overloads Property strDriverName() As String
        Get
            Return _strDriverName
        End Get
        Set(ByVal Value As String)
            _strDriverName = Value
        End Set
    End Property

    <XmlElement("intTicketID")> _
    Public Overloads Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantID")> _
    Public Overloads Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("strNotes")> _
    Public Overloads Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    ''' <summary>
    ''' Written as an xs:dateTime string. Whether a time zone offset appears depends on the value's
    ''' Kind, so callers should be consistent about local or UTC times.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
    Public Overloads Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElement("intStageID")> _
    Public Overloads Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    <XmlElement("intReasonID")> _
    Public Overloads Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    ''' <summary>
    ''' As with the other integers, 0 is sent when no user was set. Receivers cannot tell an unset
    ''' value from an explicit 0.
    ''' </summary>
    <XmlElement("intUserAssignedTo")> _
    Public Overloads Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intUserAssignedTo = Value
        End Set
    End Property
End Class
