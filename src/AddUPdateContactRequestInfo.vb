Imports system.xml.serialization


''' <summary>
''' Request body for the add or update contact operation. XmlSerializer builds it through the
''' implicit public parameterless constructor and fills each property from the child element named
''' in its XmlElement attribute, under the AddUPdateContactRequestInfo root.
''' </summary>
<XmlRoot("AddUPdateContactRequestInfo")> _
Public Class AddUPdateContactRequestInfo
    ''' <summary>
    ''' Operation text is taken exactly as received. Nothing in this class checks its value, and it
    ''' stays Nothing when the element is omitted.
    ''' </summary>
    Private _strOperation As String
    <XmlElement("strOperation")> _
    Public Property strOperation() As String
        Get
            Return _strOperation
        End Get
        Set(ByVal Value As String)
            _strOperation = Value
        End Set
    End Property
    ''' <summary>
    ''' Integer members default to 0 when their element is absent. After deserialization, a missing
    ''' organisation id and an explicit 0 look the same.
    ''' </summary>
    Private _intOrganisationID As Integer
    <XmlElement("intOrganisationID")> _
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationID = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing here relates this id to strOperation. A request may carry any combination of the
    ''' two, including a contact id of 0.
    ''' </summary>
    Private _intContactID As Integer
    <XmlElement("intContactID")> _
    Public Property intContactID() As Integer
        Get
            Return _intContactID
        End Get
        Set(ByVal Value As Integer)
            _intContactID = Value
        End Set
    End Property
    Private _int_ContactCategoryID As Integer
    <XmlElement("int_ContactCategoryID")> _
    Public Property int_ContactCategoryID() As Integer
        Get
            Return _int_ContactCategoryID
        End Get
        Set(ByVal Value As Integer)
            _int_ContactCategoryID = Value
        End Set
    End Property
    ''' <summary>
    ''' String members are Nothing when their element is missing, and an empty string when the
    ''' element is present but empty, such as &lt;nv_ContactName/&gt;.
    ''' </summary>
    Private _nv_ContactName As String
    <XmlElement("nv_ContactName")> _
    Public Property nv_ContactName() As String
        Get
            Return _nv_ContactName
        End Get
        Set(ByVal Value As String)
            _nv_ContactName = Value
        End Set
    End Property
    ''' <summary>
    ''' The five address lines are independent properties. This class enforces no order, no length
    ''' limit and no rule that earlier lines be filled first.
    ''' </summary>
    Private _nv_ContactAddress1 As String
    <XmlElement("nv_ContactAddress1")> _
    Public Property nv_ContactAddress1() As String
        Get
            Return _nv_ContactAddress1
        End Get
        Set(ByVal Value As String)
            _nv_ContactAddress1 = Value
        End Set
    End Property
    Private _nv_ContactAddress2 As String
    <XmlElement("nv_ContactAddress2")> _
    Public Property nv_ContactAddress2() As String
        Get
            Return _nv_ContactAddress2
        End Get
        Set(ByVal Value As String)
            _nv_ContactAddress2 = Value
        End Set
    End Property
    Private _nv_ContactAddress3 As String
    <XmlElement("nv_ContactAddress3")> _
    Public Property nv_ContactAddress3() As String
        Get
            Return _nv_ContactAddress3
        End Get
        Set(ByVal Value As String)
            _nv_ContactAddress3 = Value
        End Set
    End Property
    Private _nv_ContactAddress4 As String
    <XmlElement("nv_ContactAddress4")> _
    Public Property nv_ContactAddress4() As String
        Get
            Return _nv_ContactAddress4
        End Get
        Set(ByVal Value As String)
            _nv_ContactAddress4 = Value
        End Set
    End Property
    Private _nv_ContactAddress5 As String
    <XmlElement("nv_ContactAddress5")> _
    Public Property nv_ContactAddress5() As String
        Get
            Return _nv_ContactAddress5
        End Get
        Set(ByVal Value As String)
            _nv_ContactAddress5 = Value
        End Set
    End Property
    ''' <summary>
    ''' The postcode is kept as text, so spacing and letters pass through exactly as sent, with no
    ''' format check.
    ''' </summary>
    Private _nv_ContactPostCode As String
    <XmlElement("nv_ContactPostCode")> _
    Public Property nv_ContactPostCode() As String
        Get
            Return _nv_ContactPostCode
        End Get
        Set(ByVal Value As String)
            _nv_ContactPostCode = Value
        End Set
    End Property
    Private _nv_ContactCountry As String
    <XmlElement("nv_ContactCountry")> _
    Public Property nv_ContactCountry() As String
        Get
            Return _nv_ContactCountry
        End Get
        Set(ByVal Value As String)
            _nv_ContactCountry = Value
        End Set
    End Property
    ''' <summary>
    ''' Holding the telephone number as a String keeps leading zeros and a leading plus sign, which
    ''' an Integer would drop.
    ''' </summary>
    Private _nv_ContactTelephoneNumber As String
    <XmlElement("nv_ContactTelephoneNumber")> _
    Public Property nv_ContactTelephoneNumber() As String
        Get
            Return _nv_ContactTelephoneNumber
        End Get
        Set(ByVal Value As String)
            _nv_ContactTelephoneNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Like the other Integer ids, this is 0 when the intAttendantID element is not supplied.
    ''' </summary>
    Private _intAttendantID As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' Stage id, also 0 when absent. Nothing here checks which stage values are allowed.
    ''' </summary>
    Private _intStageID As Integer
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' The locale identifier is free text. No culture object is created or validated from it here.
    ''' </summary>
    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
End Class
