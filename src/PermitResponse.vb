Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Xml.Serialization

<XmlRoot("RevokePermitResponse")> _
Public Class RevokePermitResponse
#Region "Declarations"
    Private _strResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String
#End Region
#Region "Properties"
    ''' <summary>
    ''' Response Status – 0 = OK, -1 = Error
    ''' </summary>
    <XmlElement("response_code")> _
    Public Property ResponseCode() As String
        Get
            Return _strResponseCode
        End Get
        Set(ByVal value As String)
            _strResponseCode = value
        End Set
    End Property

    ''' <summary>
    ''' Message Type – “Error” or “Success”
    ''' </summary>
    <XmlElement("response_level")> _
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal value As String)
            _strResponseLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Message String; if successful the string includes result data. 
    ''' </summary>
    <XmlElement("response_message")> _
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal value As String)
            _strResponseMessage = value
        End Set
    End Property
#End Region
End Class

<XmlRoot("Permit")> _
Public Class Permit
#Region "Declarations"
    Private _permitNumber As String
    Private _permitType As String
    Private _dateIssued As DateTime
    Private _dateValidUntil As DateTime
    Private _stage As String
    Private _zone As String
    Private _renewalFees As Decimal
    Private _renewable As Boolean
    Private _processPayment As Boolean
#End Region
#Region "Properties"
    ''' <summary>
    ''' Permit Number
    ''' </summary>
    <XmlElement("permitNumber")> _
    Public Property PermitNumber() As String
        Get
            Return _permitNumber
        End Get
        Set(ByVal value As String)
            _permitNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Permit Type (Applies to Pay200 Program) – ‘Modify’, ‘Renew’, ‘Recurring’, ‘202’, ‘NewApp’
    ''' </summary>
    <XmlElement("permitType")> _
    Public Property PermitType() As String
        Get
            Return _permitType
        End Get
        Set(ByVal value As String)
            _permitType = value
        End Set
    End Property

    ''' <summary>
    ''' The date the permit was issued. 
    ''' For all Pay200 Permit Types the following formula will be used for the Issued Date –
    ''' Final Date of Operation (FDO) – 365 Days = Issued Date
    ''' </summary>
    <XmlElement("dateIssued")> _
    Public Property DateIssued() As DateTime
        Get
            Return _dateIssued
        End Get
        Set(ByVal value As DateTime)
            _dateIssued = value
        End Set
    End Property

    ''' <summary>
    ''' The expiration date (Permit Date)
    ''' </summary>
    <XmlElement("dateValidUntil")> _
    Public Property DateValidUntil() As DateTime
        Get
            Return _dateValidUntil
        End Get
        Set(ByVal value As DateTime)
            _dateValidUntil = value
        End Set
    End Property

    ''' <summary>
    ''' Permit status – either ‘Current’ or ‘Expired’
    ''' </summary>
    <XmlElement("stage")> _
    Public Property stage() As String
        Get
            Return _stage
        End Get
        Set(ByVal value As String)
            _stage = value
        End Set
    End Property

    ''' <summary>
    ''' The zone number for which the permit is valid
    ''' </summary>
    <XmlElement("zone")> _
    Public Property zone() As String
        Get
            Return _zone
        End Get
        Set(ByVal value As String)
            _zone = value
        End Set
    End Property

    ''' <summary>
    ''' Licensee renewal fees calculated in conjunction with Longterm Programs for Pay200 Permit Types – ‘Recurring’ and ‘NewApp’.  Otherwise, value is ‘0.00’
    ''' </summary>
    <XmlElement("renewalFees")> _
    Public Property renewalFees() As Decimal
        Get
            Return _renewalFees
        End Get
        Set(ByVal value As Decimal)
            _renewalFees = value
        End Set
    End Property

    ''' <summary>
    ''' True or false if the permit can be renewed
    ''' </summary>
    <XmlElement("renewable")> _
    Public Property renewable() As Boolean
        Get
            Return _renewable
        End Get
        Set(ByVal value As Boolean)
            _renewable = value
        End Set
    End Property

    ''' <summary>
    ''' If true, The PLATE & DATE payment process can be enabled for this specific permit.
    ''' </summary>
    <XmlElement("processPayment")> _
    Public Property processPayment() As Boolean
        Get
            Return _processPayment
        End Get
        Set(ByVal value As Boolean)
            _processPayment = value
        End Set
    End Property
#End Region
End Class
