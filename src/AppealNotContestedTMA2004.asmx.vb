' Exposes one SOAP operation that hands an appeal-not-contested request to the BO_TicketTMA2004
' business object and returns the outcome as an error code and message. The web method assigns the
' caller's request to the business object, runs its AppealNotContestedTMA2004 method and copies
' that object's response fields into a fresh response. Exceptions from the call are caught and
' returned as a code and message rather than as a SOAP fault. The two Info classes fix the XML
' shape of the request and the response through their XmlRoot and XmlElement names.
Imports System.Web.Services
Imports System.Xml.Serialization
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://www.parkingservices.example/", Description:="This web service contains the functions for Appeal Not Contensted TMA 2004 operation.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class AppealNotContestedTMA2004
    Inherits WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Appeal Not Contensted TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function AppealNotContestedTMA2004(ByVal objRequest As AppealNotContestedTMA2004RequestInfo) As AppealNotContestedTMA2004ResponseInfo

        Dim objResponseInfo As New AppealNotContestedTMA2004ResponseInfo
        Dim objBOTicket As New BO_TicketTMA2004

        With objBOTicket
            .AppealNotContestedTMA2004RequestInfo = objRequest
            Try
                .AppealNotContestedTMA2004()
                ' Both fields are copied as the business object left them, so a Nothing code or
                ' message reaches the caller unchanged.
                objResponseInfo.ErrorCode = .AppealNotContestedTMA2004ResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = .AppealNotContestedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Visual Basic fills Err from the exception caught here; its Integer Number is
                ' converted to the string ErrorCode.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With

        objBOTicket = Nothing

        Return objResponseInfo
    End Function


End Class

<XmlRootAttribute("AppealNotContestedTMA2004RequestInfo")>
Public Class AppealNotContestedTMA2004RequestInfo

#Region "Class Member Declarations"

    ''' <summary>
    ''' An element missing from the request XML leaves its field at the default: 0 for the integers,
    ''' Nothing for the notes and Date.MinValue for the event date.
    ''' </summary>
    Private _intAttendantID, _intTicketID As Integer
    ''' <summary>
    ''' The stage ID is held as a String behind an Integer property, so Visual Basic converts on
    ''' each get and set: 3 is stored as "3" and read back as 3.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As Date
    Private _strNotes As String
    Private _intReasonID As Integer

#End Region

    ''' <summary>
    ''' Each XmlElementAttribute string fixes the element name on the wire, so changing it breaks
    ''' existing clients while renaming the property alone does not.
    ''' </summary>
    <XmlElementAttribute("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            intAttendantId = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElementAttribute("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElementAttribute("intStageID")>
    Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    <XmlElementAttribute("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElementAttribute("strNotes")>
    Public Property strNotes() As String
        Get
            strNotes = _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <XmlElementAttribute("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

End Class

<XmlRootAttribute("AppealNotContestedTMA2004ResponseInfo")>
Public Class AppealNotContestedTMA2004ResponseInfo

#Region "Class Member Declarations"

    Private _ErrorCode As String
    Private _ErrorMessage As String

#End Region

    <XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
