Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Xml.Serialization

<XmlRoot("GetPermitByRegResponse")> _
Public Class GetPermitByRegResponse
#Region "Declarations"
    Private _strResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String
    Private _permitList As List(Of Permit)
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

    ''' <summary>
    ''' This element contains the current list of active (not processed) Permits in the database and all of the associated information of each Permit.
    ''' </summary>
    <XmlArrayItem("permit", GetType(Permit))> _
    <XmlArray("Permits")> _
    Public Property PermitList() As List(Of Permit)
        Get
            Return _permitList
        End Get
        Set(ByVal value As List(Of Permit))
            _permitList = value
        End Set
    End Property

#End Region
#Region "Constructors"
    Public Sub New()
        PermitList = New List(Of Permit)()
    End Sub
#End Region
End Class
