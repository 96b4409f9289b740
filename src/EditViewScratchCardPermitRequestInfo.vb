' Defines the XML-serializable input for editing a scratch card permit sale: the attendant, the
' sale identifier, a contact name with five address lines, postcode, country and phone, notes, and
' an integer contact-details value. Each property only stores and returns its backing field, with
' no checks, and its XmlElement name equals the property name. Elements missing from the request
' leave integers at 0 and strings at Nothing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web.Services.Description

<XmlRoot("EditViewScratchCardPermitRequestInfo")> _
Public Class EditViewScratchCardPermitRequestInfo

    Private _intAttendantID As Integer
    Private _strContactName As String
    Private _strContactAddr1 As String
    Private _strContactAddr2 As String
    Private _strContactAddr3 As String
    Private _strContactAddr4 As String
    Private _strContactAddr5 As String
    ''' <summary>
    ''' Postcode and phone are plain strings, so no format is enforced here; any text, an empty
    ''' string or Nothing passes through to BO_Permit unchanged.
    ''' </summary>
    Private _strContactPostCode As String
    Private _strContactCountry As String
    Private _strContactPhone As String
    ''' <summary>
    ''' The notes are free text with no length limit at this layer.
    ''' </summary>
    Private _strNotes As String
    ''' <summary>
    ''' intContactDetails is an Integer while the contact fields are strings. What its values mean
    ''' is decided outside this class, and an absent element gives 0.
    ''' </summary>
    Private _intContactDetails As Integer
    ''' <summary>
    ''' The sale to edit is identified only by this integer. A missing element gives 0, which this
    ''' class does not reject.
    ''' </summary>
    Private _intScratchCardSaleID As Integer

    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set(ByVal Value As Integer)
            Me._intAttendantID = Value
        End Set
    End Property
    <XmlElement("strContactName")> _
    Public Property strContactName() As String
        Get
            Return Me._strContactName
        End Get
        Set(ByVal Value As String)
            Me._strContactName = Value
        End Set
    End Property
    <XmlElement("strContactAddr1")> _
    Public Property strContactAddr1() As String
        Get
            Return Me._strContactAddr1
        End Get
        Set(ByVal Value As String)
            Me._strContactAddr1 = Value
        End Set
    End Property
    <XmlElement("strContactAddr2")> _
    Public Property strContactAddr2() As String
        Get
            Return Me._strContactAddr2
        End Get
        Set(ByVal Value As String)
            Me._strContactAddr2 = Value
        End Set
    End Property
    <XmlElement("strContactAddr3")> _
    Public Property strContactAddr3() As String
        Get
            Return Me._strContactAddr3
        End Get
        Set(ByVal Value As String)
            Me._strContactAddr3 = Value
        End Set
    End Property
    <XmlElement("strContactAddr4")> _
    Public Property strContactAddr4() As String
        Get
            Return Me._strContactAddr4
        End Get
        Set(ByVal Value As String)
            Me._strContactAddr4 = Value
        End Set
    End Property
    <XmlElement("strContactAddr5")> _
    Public Property strContactAddr5() As String
        Get
            Return Me._strContactAddr5
        End Get
        Set(ByVal Value As String)
            Me._strContactAddr5 = Value
        End Set
    End Property
    <XmlElement("strContactPostCode")> _
    Public Property strContactPostCode() As String
        Get
            Return Me._strContactPostCode
        End Get
        Set(ByVal Value As String)
            Me._strContactPostCode = Value
        End Set
    End Property
    <XmlElement("strContactPhone")> _
    Public Property strContactPhone() As String
        Get
            Return Me._strContactPhone
        End Get
        Set(ByVal Value As String)
            Me._strContactPhone = Value
        End Set
    End Property
    <XmlElement("strContactCountry")> _
    Public Property strContactCountry() As String
        Get
            Return Me._strContactCountry
        End Get
        Set(ByVal Value As String)
            Me._strContactCountry = Value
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
    ''' Integer elements must hold whole-number text, or XmlSerializer fails to read the request
    ''' before the service method runs.
    ''' </summary>
    <XmlElement("intScratchCardSaleID")> _
    Public Property intScratchCardSaleID() As Integer
        Get
            Return Me._intScratchCardSaleID
        End Get
        Set(ByVal Value As Integer)
            Me._intScratchCardSaleID = Value
        End Set
    End Property
    <XmlElement("intContactDetails")> _
    Public Property intContactDetails() As Integer
        Get
            Return Me._intContactDetails
        End Get
        Set(ByVal Value As Integer)
            Me._intContactDetails = Value
        End Set
    End Property

End Class
