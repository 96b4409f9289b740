' Defines the XML-serialized request for adding a photo to a ticket. It carries the ticket,
' attendant, stage, event time, reason, the attachment content, a text description, the original
' file name and a locale. Each property maps to an element of the same name, and an element the
' caller omits leaves the type default: 0, DateTime.MinValue, or Nothing for strings.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Xml.Serialization

<System.Xml.Serialization.XmlRoot("addPhotoRequestInfo")> _
Public Class addPhotoRequestInfo
#Region "Properties"

    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intStageID As Integer
    Private _dtEventDateTime As DateTime
    Private _intReasonID As Integer
    ''' <summary>
    ''' The attachment is kept as a String rather than a Byte array. XmlSerializer therefore writes
    ''' it as ordinary element text instead of encoding it as base64.
    ''' </summary>
    Private _binAttachment As String
    Private _ntxtTextDesc As String
    Private _nvOriginalFileName As String
    Private _nvLocaleID As String


#End Region


    <System.Xml.Serialization.XmlElement("intTicketID")> _
     Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAttendantID")> _
      Public Property intAttendantID() As Integer
        Get
            intAttendantID = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intStageID")> _
      Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Read and written as xs:dateTime; an absent element leaves DateTime.MinValue.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
      Public Property dtEventDateTime() As DateTime
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intReasonID")> _
     Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("binAttachment")> _
   Public Property binAttachment() As String
        Get
            binAttachment = _binAttachment
        End Get
        Set(ByVal Value As String)
            _binAttachment = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ntxtTextDesc")> _
      Public Property ntxtTextDesc() As String
        Get
            ntxtTextDesc = _ntxtTextDesc
        End Get
        Set(ByVal Value As String)
            _ntxtTextDesc = Value
        End Set
    End Property
    ''' <summary>
    ''' The file name is passed through unchanged; nothing in this class checks or trims it.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("nvOriginalFileName")> _
      Public Property nvOriginalFileName() As String
        Get
            nvOriginalFileName = _nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            _nvOriginalFileName = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvLocaleID")> _
Public Property nvLocaleID() As String
        Get
            nvLocaleID = _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
End Class
