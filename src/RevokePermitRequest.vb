Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Xml.Serialization

<XmlRoot("RevokePermitRequest")> _
Public Class RevokePermitRequest
#Region "Declarations"
    Private _permitNumber As String
    Private _reg As String
    Private _reason As String
    Private _issueDate As DateTime
    Private _expireDate As DateTime
#End Region
#Region "Properties"
    ''' <summary>
    ''' Permit Number 
    ''' 1. Used to Identify Permit 
    ''' 2. UniqueIdentifier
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
    ''' Permit Plate Number
    ''' </summary>
    <XmlElement("reg")> _
    Public Property Reg() As String
        Get
            Return _reg
        End Get
        Set(ByVal value As String)
            _reg = value
        End Set
    End Property

    ''' <summary>
    ''' Permission Revoke Reason
    ''' </summary>
    <XmlElement("reason")> _
    Public Property Reason() As String
        Get
            Return _reason
        End Get
        Set(ByVal value As String)
            _reason = value
        End Set
    End Property

    ''' <summary>
    ''' The date the permit was issued
    ''' </summary>
    <XmlElement("issueDate")> _
    Public Property IssueDate() As DateTime
        Get
            Return _issueDate
        End Get
        Set(ByVal value As DateTime)
            _issueDate = value
        End Set
    End Property

    ''' <summary>
    ''' The expiration date (Permit Date)
    ''' If the owner decides to cancel a permit without letting the officer mark it as renewed. This field will be filled in with the Permit End Date on record, otherwise will be as reported by the owner.
    ''' </summary>
    <XmlElement("expireDate")> _
    Public Property ExpireDate() As DateTime
        Get
            Return _expireDate
        End Get
        Set(ByVal value As DateTime)
            _expireDate = value
        End Set
    End Property

#End Region
#Region "Constructors"
    Public Sub New()

    End Sub
#End Region
End Class
