Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Report request carrying a date range, a record count and an attendant. Nothing here checks that
''' dtFromDate precedes dtToDate or that intNoOfRecords is positive.
''' </summary>
<XmlRoot("GenericReportRequestInfo")> _
Public Class GenericReportRequestInfo

    Private _dtFromDate As DateTime
    Private _dtToDate As DateTime
    ''' <summary>
    ''' An omitted intNoOfRecords or intAttendantId element stays 0.
    ''' </summary>
    Private _intNoOfRecords As Integer
    Private _intAttendantId As Integer
    ''' <summary>
    ''' Date elements left out of the XML stay DateTime.MinValue.
    ''' </summary>
    Private _dtEventDateTime As DateTime

    <XmlElement("dtFromDate")> _
    Public Property dtFromDate() As DateTime
        Get
            Return _dtFromDate
        End Get
        Set(ByVal value As DateTime)
            _dtFromDate = value
        End Set
    End Property

    <XmlElement("dtToDate")> _
    Public Property dtToDate() As DateTime
        Get
            Return _dtToDate
        End Get
        Set(ByVal value As DateTime)
            _dtToDate = value
        End Set
    End Property

    ''' <summary>
    ''' The element is spelled "intAttendantId" with a lowercase d, and callers must match that
    ''' spelling exactly.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    <XmlElement("intNoOfRecords")> _
    Public Property intNoOfRecords() As Integer
        Get
            Return _intNoOfRecords
        End Get
        Set(ByVal Value As Integer)
            _intNoOfRecords = Value
        End Set
    End Property
End Class
