' Exposes a SOAP web method that cancels a ticket through BO.BO_Ticket. After a cancel that does
' not throw, it can also apply field updates carried as an XML string in the request. The request
' object is handed whole to the business object, whose cancelResponseInfo supplies the code and
' message that are returned. A failed field update leaves the error code as it is and only appends
' text to the message, so a cancel that succeeded can come back with a message reporting a partial
' failure. Any exception from the cancel or the field update replaces both code and message with
' the exception's.
Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services.Protocols
Imports System
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", _
  Description:="This web service contains the function to Cancel existing Ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class CancelTicket
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The response starts with empty strings from its constructor, so both elements are always
    ''' present when it is serialized.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to cancel ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function Cancel(ByVal objRequest As cancelTicketRequestInfo) As cancelTicketResponseInfo
        Dim objCancelTicketResponseInfo As New cancelTicketResponseInfo
        Dim objBO_Ticket As New BO.BO_Ticket
        With objBO_Ticket
            ' This must be set before cancelTicket runs, because the business object reads the
            ' ticket, reason, stage and event values from this property.
            .cancelRequestInfo = objRequest
            Try
                .cancelTicket()
                objCancelTicketResponseInfo.ErrorCode = objBO_Ticket.cancelResponseInfo.ErrorCode
                objCancelTicketResponseInfo.ErrorMessage = objBO_Ticket.cancelResponseInfo.ErrorMessage
                ' The bulk field update runs after cancelTicket whatever code that call returned,
                ' as long as it did not throw. A null or empty xmlParams skips the update, and
                ' AndAlso keeps the comparison from running on Nothing.
                If IsNothing(objRequest.xmlParams) = False AndAlso objRequest.xmlParams <> String.Empty Then
                    Dim objBO_ConfigurableBulk As New BO.BO_ConfigurableBulk()
                    Dim strError As String
                    ' Using disposes the bulk object right after parsing, even if
                    ' parseXMLAndUpdateFields throws; in that case the Catch below takes over.
                    Using objBO_ConfigurableBulk
                        strError = objBO_ConfigurableBulk.parseXMLAndUpdateFields(objRequest.xmlParams)
                    End Using

                    ' If strError is Nothing or empty, VB string comparison treats it as empty and
                    ' nothing is appended. A result that starts with <br/> is also left out.
                    ' Otherwise, for example, message "Done" with strError "bad field" becomes
                    ' "Done,<br/>but some field updation from page to database was
                    ' failed.Error:bad field".
                    If strError <> String.Empty AndAlso strError.StartsWith("<br/>") = False Then
                        objCancelTicketResponseInfo.ErrorMessage = String.Format("{0},<br/>but some field updation from page to database was failed.Error:{1}", objCancelTicketResponseInfo.ErrorMessage, strError)
                    End If
                End If
            Catch ex As Exception
                ' Err.Number is an Integer and is converted implicitly to the String ErrorCode.
                objCancelTicketResponseInfo.ErrorCode = Err.Number
                objCancelTicketResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Ticket = Nothing
        Cancel = objCancelTicketResponseInfo
    End Function
End Class

''' <summary>
'''Return ResponseInfo object to web service method
''' </summary>
<XmlRoot("cancelTicketResponseInfo")> _
Public Class cancelTicketResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    Private _ErrorMessage As String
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
    ''' Both fields start empty rather than Nothing, so a response is serialized with ErrorCode and
    ''' ErrorMessage elements even when neither is set later.
    ''' </summary>
    Public Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub
End Class

''' <summary>
'''Receive RequestInfo object to web service method
''' </summary>
<XmlRoot("cancelTicketRequestInfo")> _
Public Class cancelTicketRequestInfo

    Private _intTicketID As Integer
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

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

    Private _intCancelReason As Integer
    <XmlElement("intCancelReason")> _
    Public Property intCancelReason() As Integer
        Get
            Return _intCancelReason
        End Get
        Set(ByVal Value As Integer)
            _intCancelReason = Value
        End Set
    End Property

    Private _strAddNote As String
    <XmlElement("strAddNote")> _
    Public Property strAddNote() As String
        Get
            Return _strAddNote
        End Get
        Set(ByVal Value As String)
            _strAddNote = Value
        End Set
    End Property

    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Int32 is the same type as Integer; a missing element gives 0.
    ''' </summary>
    Private _intStageID As Int32
    <XmlElement("intStageID")> _
    Public Property intStageID() As Int32
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Int32)
            _intStageID = Value
        End Set
    End Property
    ''' <summary>
    ''' This is raw XML text passed unchanged to parseXMLAndUpdateFields. Because it is a string
    ''' element, the XML arrives escaped inside the request body rather than as child elements.
    ''' </summary>
    Private _xmlParams As String
    <XmlElement("xmlParams")> _
    Public Property xmlParams() As String
        Get
            Return _xmlParams
        End Get
        Set(ByVal Value As String)
            _xmlParams = Value
        End Set
    End Property


    Private _nvDesc As String
    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property


    Private _nvStatus As String
    <XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property

    Private _intEventType As Integer
    <XmlElement("intEventType")> _
    Public Property intEventType() As Integer
        Get
            Return _intEventType
        End Get
        Set(ByVal Value As Integer)
            _intEventType = Value
        End Set
    End Property

    Private _intEventDesc As Integer
    <XmlElement("intEventDesc")> _
    Public Property intEventDesc() As Integer
        Get
            Return _intEventDesc
        End Get
        Set(ByVal Value As Integer)
            _intEventDesc = Value
        End Set
    End Property
    ''' <summary>
    ''' bitPayment and isBulkAction are Booleans that deserialize as False when their elements are
    ''' absent.
    ''' </summary>
    Private _bitPayment As Boolean
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
        End Set
    End Property
    Private _isBulkAction As Boolean
    <XmlElement("isBulkAction")> _
    Public Property isBulkAction() As Boolean
        Get
            Return _isBulkAction
        End Get
        Set(ByVal Value As Boolean)
            _isBulkAction = Value
        End Set
    End Property
    ''' <summary>
    ''' The locale ID is text and stays Nothing when not sent.
    ''' </summary>
    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create the request during
    ''' deserialization.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
