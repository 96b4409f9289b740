Imports System.Xml.Serialization

''' <summary>
''' The root element is named UndoPaymentRequestInfo rather than after the class, so a document read
''' on its own with XmlSerializer must use that name; child elements still match the property names.
''' </summary>
<XmlRoot("UndoPaymentRequestInfo")>
Public Class UndoLastActionRequestInfo

    ''' <summary>
    ''' The source type and object ID are passed as a pair; nothing here checks that the ID belongs
    ''' to that type, and either one omitted reads as 0.
    ''' </summary>
    Private _intSourceTypeID As Integer
    Private _intObjectID As Integer
    ''' <summary>
    ''' The underscore belongs to the element name, so a request must send int_UndoRecordID spelled
    ''' exactly that way or the value stays 0.
    ''' </summary>
    Private _int_UndoRecordID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _nvLocaleID As String

    <XmlElement("intSourceTypeID")>
    Public Property intSourceTypeID() As Integer
        Get
            Return _intSourceTypeID
        End Get
        Set(ByVal x As Integer)
            _intSourceTypeID = x
        End Set
    End Property

    <XmlElement("intObjectID")>
    Public Property intObjectID() As Integer
        Get
            Return _intObjectID
        End Get
        Set(ByVal x As Integer)
            _intObjectID = x
        End Set
    End Property

    <XmlElement("int_UndoRecordID")>
    Public Property int_UndoRecordID() As Integer
        Get
            Return _int_UndoRecordID
        End Get
        Set(ByVal x As Integer)
            _int_UndoRecordID = x
        End Set
    End Property

    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal x As Integer)
            _intAttendantID = x
        End Set
    End Property

    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal x As String)
            _strNotes = x
        End Set
    End Property

    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal x As Integer)
            _intReasonID = x
        End Set
    End Property

    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal x As String)
            _nvLocaleID = x
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer requires this public parameterless constructor to build the object before it
    ''' sets the properties.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
