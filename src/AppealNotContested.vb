' Exposes a SOAP web method that records an appeal as not contested for a ticket. The caller's
' request object is handed to BO_Ticket, which does the work, and the business object's error code
' and message are copied into a fresh response object. The request and response classes below
' define the XML shapes that callers send and receive. The outcome is reported only through
' ErrorCode and ErrorMessage, not through SOAP faults.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

<WebService(Namespace:="http://www.ticketing.example/", Description:="This web service contains the functions for Appeal Not Contensted operation.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AppealNotContested : Inherits WebService
    ''' <summary>
    ''' The request reaches BO_Ticket through its AppealNotContestedRequestInfo property, so that
    ''' property must be set before AppealNotContested is called. The result is read back from the
    ''' business object's own response property, not from a return value.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Appeal Not Contensted for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function AppealNotContested(ByVal objRequest As AppealNotContestedRequestInfo) As AppealNotContestedResponseInfo
        Dim objResponse As New AppealNotContestedResponseInfo
        Dim b As New BO_Ticket
        With b
            .AppealNotContestedRequestInfo = objRequest
            Try
                .AppealNotContested()
                objResponse.ErrorCode = b.AppealNotContestedResponseInfo.ErrorCode
                objResponse.ErrorMessage = b.AppealNotContestedResponseInfo.ErrorMessage
            Catch ex As Exception
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With
        b = Nothing
        Return objResponse
    End Function

End Class

''' <summary>
''' Deserialized from the SOAP body; each property maps to an XML element of the same name, so
''' renaming an XmlElement changes the wire format callers must send.
''' </summary>
<XmlRoot("AppealNotContestedRequestInfo")> _
Public Class AppealNotContestedRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    <XmlElement("intStageID")> _
   Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)

            _intStageID = value
        End Set
    End Property
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
End Class

<XmlRoot("AppealNotContestedResponseInfo")> _
Public Class AppealNotContestedResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
