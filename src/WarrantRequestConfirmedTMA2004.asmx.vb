Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions for Warrant Request Confirmed TMA 2004 operation.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class WarrantRequestConfirmedTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Runs the warrant-request action on BO_TicketTMA2004. Then, only if that call did not throw,
    ''' it applies extra field updates from xmlParams. The reply carries the main action's error
    ''' code, with a message that a field-update problem may extend.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Warrant Request Confirmed TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
Public Function WarrantRequestConfirmedTMA2004(ByVal objRequest As WarrantRequestConfirmedTMA2004RequestInfo) As WarrantRequestConfirmedTMA2004ResponseInfo
        Dim WarrantRequestConfirmedTMA2004ResponseInfo As New WarrantRequestConfirmedTMA2004ResponseInfo
        Dim bo_ticket As New torriZa.BO.BO_TicketTMA2004
        With bo_ticket

            ' The business method takes no arguments and reads the request through this property,
            ' so the property must be set before the call.
            .WarrantRequestConfirmedTMA2004RequestInfo = objRequest

            Try
                .WarrantRequestConfirmedTMA2004()
                WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode = bo_ticket.WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode
                WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = bo_ticket.WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage
                Dim errMsg As String
                ' IsNothing is tested first and AndAlso short-circuits, so a Nothing xmlParams
                ' never reaches the comparison. An empty string is skipped too, so no
                ' BO_ConfigurableBulk is created when there is nothing to parse.
                If Not IsNothing(objRequest.xmlParams) AndAlso objRequest.xmlParams <> String.Empty Then
                    ' Using disposes the BO_ConfigurableBulk as soon as parsing returns, or if it
                    ' throws.
                    Using objBo_ConfigurableBulk = New torriZa.BO.BO_ConfigurableBulk
                        errMsg = objBo_ConfigurableBulk.parseXMLAndUpdateFields(objRequest.xmlParams)
                    End Using
                    ' VB compares a Nothing string as equal to String.Empty, so a Nothing errMsg
                    ' skips this block, and text starting with "<br/>" is also left out of the
                    ' reply. For example, a main message of "Saved" with errMsg "bad value" gives
                    ' "Saved,<br/>but some field updation from page to database was
                    ' failed.Error:bad value". ErrorCode is never changed by a field-update
                    ' problem.
                    If errMsg <> String.Empty AndAlso Not errMsg.StartsWith("<br/>") Then
                        WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = String.Format("{0},<br/>but some field updation from page to database was failed.Error:{1}", WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage, errMsg)
                    End If
                End If
            Catch ex As Exception
                ' The field updates run inside the same Try, so an exception from
                ' parseXMLAndUpdateFields replaces the main action's code and message here, even
                ' when the main action itself completed.
                WarrantRequestConfirmedTMA2004ResponseInfo.ErrorCode = Err.Number
                WarrantRequestConfirmedTMA2004ResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        bo_ticket = Nothing
        WarrantRequestConfirmedTMA2004 = WarrantRequestConfirmedTMA2004ResponseInfo
    End Function
End Class

''' <summary>
''' Request contract built by XmlSerializer. Absent elements keep their defaults: 0, False, Nothing
''' or DateTime.MinValue.
''' </summary>
<XmlRoot("WarrantRequestConfirmedTMA2004RequestInfo")> _
Public Class WarrantRequestConfirmedTMA2004RequestInfo
    Public Sub New()
    End Sub

    Private _isBulkAction As Boolean
    ''' <summary>
    ''' The fully qualified attribute name has the same effect as the short XmlElement form used on
    ''' the other properties.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("isBulkAction")> _
   Public Property isBulkAction() As Boolean
        Get
            Return _isBulkAction
        End Get
        Set(ByVal value As Boolean)
            _isBulkAction = value
        End Set
    End Property

    Private _bitPayment As Boolean
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property
    ''' <summary>
    ''' Element names here are intEventDesc and intEventType, without the ID suffix used in the
    ''' ConfigurableMark request, so callers must send exactly these names.
    ''' </summary>
    Private _intEventDesc As Integer
    <XmlElement("intEventDesc")> _
    Public Property intEventDesc() As Integer
        Get
            Return _intEventDesc
        End Get
        Set(ByVal value As Integer)
            _intEventDesc = value
        End Set
    End Property
    Private _intEventType As Integer
    <XmlElement("intEventType")> _
    Public Property intEventType() As Integer
        Get
            Return _intEventType
        End Get
        Set(ByVal value As Integer)
            _intEventType = value
        End Set
    End Property

    Private _nvStatus As String
    <XmlElement("nvStatus")> _
  Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property
    Private _nvDesc As String
    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
        End Set
    End Property

    ''' <summary>
    ''' The XML is carried as a single string, so its markup arrives escaped in the SOAP body. It is
    ''' parsed only later, by BO_ConfigurableBulk, and only when it is non-empty.
    ''' </summary>
    Private _xmlParams As String
    <XmlElement("xmlParams")> _
    Public Property xmlParams() As String
        Get
            Return _xmlParams
        End Get
        Set(ByVal value As String)
            _xmlParams = value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElement("intAttendantId")> _
  Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    Private _intTicketID As Integer
    <XmlElement("intTicketID")> _
  Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    Private _intStageID As String
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property
    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    Private _intReasonID As Integer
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

''' <summary>
''' Response contract. The constructor leaves both fields as Nothing, so XmlSerializer omits any
''' element that was never assigned.
''' </summary>
<XmlRoot("WarrantRequestConfirmedTMA2004ResponseInfo")> _
Public Class WarrantRequestConfirmedTMA2004ResponseInfo
    Public Sub New()
    End Sub

    Private _ErrorCode As String
    <XmlElementAttribute("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElementAttribute("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
