Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.pcnservices.example/", Description:="This web service contains the function to update the history details for attachment file used with that event.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class SaveHistoryDetails
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' This WebMethod has no Description, so the WSDL carries no text for the operation. It
    ''' attaches the request to a BO_Ticket, calls saveHistoryDetails, and copies back ErrorCode and
    ''' ErrorMessage, turning exceptions inside Try into those fields.
    ''' </summary>
    <WebMethod()>
    Public Function saveHistoryDetails(objRequest As saveHistoryDetailsRequestInfo) As saveHistoryDetailsResponseInfo

        Dim Result As New saveHistoryDetailsResponseInfo
        Dim objTicket As New torriZa.BO.BO_Ticket
        Dim temp As torriZa.BO.BO_Ticket
        ' temp is only a second reference to objTicket, so the response read from objTicket is the
        ' one saveHistoryDetails left on this instance.
        temp = objTicket
        temp.saveHistoryDetailsRequestInfo = objRequest

        Try
            temp.saveHistoryDetails()
            Result.ErrorCode = objTicket.saveHistoryDetailsResponseInfo.ErrorCode
            Result.ErrorMessage = objTicket.saveHistoryDetailsResponseInfo.ErrorMessage
        Catch errException As Exception
            ' Err is filled from the caught exception, and its numeric Number becomes the text of
            ' ErrorCode.
            Result.ErrorCode = Err.Number
            Result.ErrorMessage = errException.Message
        End Try
        temp = Nothing
        objTicket = Nothing
        Return Result
    End Function
End Class

<XmlRoot("saveHistoryDetailsResponseInfo")> _
Public Class saveHistoryDetailsResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty-string defaults keep both elements present in the serialized response.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class
''' <summary>
''' The request carries three values. An omitted intAttachmentId reads as 0, and omitted strings
''' stay Nothing.
''' </summary>
<XmlRoot("saveHistoryDetailsRequestInfo")> _
Public Class saveHistoryDetailsRequestInfo

    Private _strAttachmentType As String
    Private _intAttachmentId As Integer
    Private _ntxtTextDesc As String

    <XmlElement("strAttachmentType")> _
    Public Property strAttachmentType() As String
        Get
            Return _strAttachmentType
        End Get
        Set(ByVal Value As String)
            _strAttachmentType = Value
        End Set

    End Property

    <XmlElement("intAttachmentId")> _
    Public Property intAttachmentId() As Integer
        Get
            Return _intAttachmentId
        End Get
        Set(ByVal Value As Integer)
            _intAttachmentId = Value
        End Set
    End Property

    <XmlElement("ntxtTextDesc")> _
    Public Property ntxtTextDesc() As String
        Get
            Return _ntxtTextDesc
        End Get
        Set(ByVal Value As String)
            _ntxtTextDesc = Value
        End Set

    End Property

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to create the request before
    ''' reading its elements.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
