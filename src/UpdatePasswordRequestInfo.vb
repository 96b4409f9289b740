Imports system.xml.serialization


''' <summary>
''' Request body for updating an attendant's password. When their elements are absent,
''' isForgetPassword defaults to False and dtPasswordChanged to DateTime.MinValue.
''' </summary>
<XmlRoot("UpdatePasswordRequestInfo")> _
Public Class UpdatePasswordRequestInfo

    Private _int_AttendantID As Integer
    <XmlElement("int_AttendantID")> _
    Public Property int_AttendantID() As Integer
        Get
            Return _int_AttendantID
        End Get
        Set(ByVal Value As Integer)
            _int_AttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored exactly as received. No hashing, length check or format check happens in
    ''' this class.
    ''' </summary>
    Private _nv_PasswordHash As String
    <XmlElement("nv_PasswordHash")> _
    Public Property nv_PasswordHash() As String
        Get
            Return _nv_PasswordHash
        End Get
        Set(ByVal Value As String)
            _nv_PasswordHash = Value
        End Set
    End Property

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

    Private _dtPasswordChanged As Date
    <XmlElement("dtPasswordChanged")> _
    Public Property dtPasswordChanged() As Date
        Get
            Return _dtPasswordChanged
        End Get
        Set(ByVal Value As Date)
            _dtPasswordChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' Deserialized from XML Schema boolean text: true, false, 1 or 0. Any other text makes
    ''' deserialization of the request fail.
    ''' </summary>
    Private _isForgetPassword As Boolean
    <XmlElement("isForgetPassword")> _
    Public Property isForgetPassword() As Boolean
        Get
            Return _isForgetPassword
        End Get
        Set(ByVal Value As Boolean)
            _isForgetPassword = Value
        End Set
    End Property

End Class
