Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

''' <summary>
''' String fields left as Nothing are omitted from the XML. An empty string is still written, as an
''' empty element.
''' </summary>
<XmlRoot("GetPVTStatusResponse")>
Public Class GetPVTStatusResponse
#Region "Response Parameters"
    Private _strResponseCode As String
    ''' <summary>
    ''' Get or Set Response Code. Ticket response code.
    ''' </summary>
    <XmlElement("response_code")>
    Public Property ResponseCode() As String
        Get
            Return _strResponseCode
        End Get
        Set(ByVal value As String)
            _strResponseCode = value
        End Set
    End Property

    Private _strResponseLevel As String
    ''' <summary>
    ''' Get or Set response Field: it’s the field that  points out which part where the error occur.
    ''' </summary>
    <XmlElement("response_level")>
    Public Property ResponseLevel() As String

        Get
            Return _strResponseLevel
        End Get
        Set(ByVal value As String)
            _strResponseLevel = value
        End Set
    End Property


    Private _strResponseMessage As String
    ''' <summary>
    ''' Get or Set Response Message Describe the error occurred.
    ''' </summary>
    <XmlElement("response_message")>
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal value As String)
            _strResponseMessage = value
        End Set
    End Property


    ''' <summary>
    ''' Date is a value type, so issued_date is always serialized. If it is never set, it carries
    ''' Date.MinValue rather than being absent.
    ''' </summary>
    Private _strIssuedDate As Date
    ''' <summary>
    ''' Get or Set Issue Date.
    ''' </summary>
    <XmlElement("issued_date")>
    Public Property IssuedDate() As Date
        Get
            Return _strIssuedDate
        End Get
        Set(ByVal value As Date)
            _strIssuedDate = value
        End Set
    End Property
#End Region

End Class
