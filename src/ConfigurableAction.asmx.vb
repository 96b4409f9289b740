Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Web.Script.Services
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports torriZa.BO
Imports torriZa.DS


<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service carries a configurable parameter array and calls a specified SP.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ConfigurableAction
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' A BO_Ticket performs the configured action first. An optional second step then applies field
    ''' updates from xmlParams, and that step can only add to the message.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information including configurable parameter array,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function ConfigurableAction(ByVal objRequest As configurableActionRequestInfo) As configurableActionResponseInfo

        ' Its constructor sets both fields to empty strings. If nothing else assigns them, the
        ' serialized response still contains empty ErrorCode and ErrorMessage elements instead of
        ' leaving them out.
        Dim objResponse As New configurableActionResponseInfo
        Dim objTicket As New BO_Ticket
        With objTicket
            ' The whole request, including the stored procedure name and the parameter list, is
            ' handed to the ticket object before ConfigurableAction runs.
            .configurableRequestInfo = objRequest
            Try

                .ConfigurableAction()
                ' The stage action's own result is copied first. The field update below can only
                ' extend ErrorMessage and never changes ErrorCode.
                objResponse.ErrorCode = objTicket.configurableResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.configurableResponseInfo.ErrorMessage

                ' If some of the fields cannot be updated an error message is added, without affecting the stage action itself.
                If Not IsNothing(objRequest.xmlParams) AndAlso objRequest.xmlParams <> String.Empty Then
                    ' Assigned only inside the Using block and read after it.
                    Dim strErrorInClientParam As String
                    ' Using disposes the bulk object whether the parse returns or throws. A throw
                    ' lands in the Catch below, which replaces the stage action's copied code and
                    ' message even though that action has already run.
                    Using objConfBulkBo As New BO_ConfigurableBulk
                        strErrorInClientParam = objConfBulkBo.parseXMLAndUpdateFields(objRequest.xmlParams)
                    End Using
                    ' In Visual Basic, Nothing compares equal to String.Empty, so a Nothing result
                    ' counts as no error and AndAlso skips StartsWith. Traces: "" leaves the
                    ' message unchanged, "<br/>x" is also ignored, and "FieldA" is appended.
                    If (strErrorInClientParam <> String.Empty AndAlso Not (strErrorInClientParam.StartsWith("<br/>"))) Then
                        ' Example: a message of "Done" and an error of "FieldA" give
                        ' "Done,<br/>ButSomeFieldUpdationFromPageToDatabaseWasFailedFieldA". The
                        ' fixed text is joined to the error without a space.
                        objResponse.ErrorMessage = String.Format("{0},<br/>ButSomeFieldUpdationFromPageToDatabaseWasFailed{1}", objResponse.ErrorMessage, strErrorInClientParam)
                    End If

                End If
            Catch ex As Exception
                ' Replaces whatever was copied above, including a success result from
                ' ConfigurableAction, with the Err number as text and the exception message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With
        objTicket = Nothing
        Return objResponse
    End Function

End Class

<XmlRoot("configurableActionResponseInfo")> _
Public Class configurableActionResponseInfo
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
    Public Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub
End Class
''' <summary>
''' Request for the configurable action. The four Param fields carry two type/value pairs as plain
''' strings, alongside an optional list of SqlParameter objects and a stored procedure name.
''' </summary>
<XmlRoot("configurableActionRequestInfo")> _
Public Class configurableActionRequestInfo

    Private _Param1Type As String
    <XmlElement("Param1Type")> _
    Public Property Param1Type() As String
        Get
            Return _Param1Type
        End Get
        Set(ByVal Value As String)
            _Param1Type = Value
        End Set
    End Property
    Private _Param1Value As String
    <XmlElement("Param1Value")> _
    Public Property Param1Value() As String
        Get
            Return _Param1Value
        End Get
        Set(ByVal Value As String)
            _Param1Value = Value
        End Set
    End Property
    Private _Param2Type As String
    <XmlElement("Param2Type")> _
    Public Property Param2Type() As String
        Get
            Return _Param2Type
        End Get
        Set(ByVal Value As String)
            _Param2Type = Value
        End Set
    End Property
    Private _Param2Value As String
    <XmlElement("Param2Value")> _
    Public Property Param2Value() As String
        Get
            Return _Param2Value
        End Get
        Set(ByVal Value As String)
            _Param2Value = Value
        End Set
    End Property
    Private _nvCaseNumber As String
    <XmlElement("nvCaseNumber")> _
    Public Property nvCaseNumber() As String
        Get
            Return _nvCaseNumber
        End Get
        Set(ByVal Value As String)
            _nvCaseNumber = Value
        End Set
    End Property
    Private _nvLocaleId As String
    <XmlElement("nvLocaleId")> _
    Public Property nvLocaleId() As String
        Get
            Return _nvLocaleId
        End Get
        Set(ByVal Value As String)
            _nvLocaleId = Value
        End Set
    End Property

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
    Private _intActionReason As Integer
    <XmlElement("intActionReason")> _
    Public Property intActionReason() As Integer
        Get
            Return _intActionReason
        End Get
        Set(ByVal Value As Integer)
            _intActionReason = Value
        End Set
    End Property
    Private _strUserNote As String
    <XmlElement("strUserNote")> _
    Public Property strUserNote() As String
        Get
            Return _strUserNote
        End Get
        Set(ByVal Value As String)
            _strUserNote = Value
        End Set
    End Property
    ''' <summary>
    ''' Date is a value type, so an absent element leaves DateTime.MinValue here.
    ''' </summary>
    Private _dtEventDateTime As Date
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is named _intNextStageID, but the property and the XML element are both
    ''' intStageID, so senders set it under that name.
    ''' </summary>
    Private _intNextStageID As Integer
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal Value As Integer)
            _intNextStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Optional XML text. When it is Nothing or empty, the web method skips the field update step
    ''' entirely.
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
    Private _sqlParameters As List(Of SqlParameter)
    ''' <summary>
    ''' XmlElement on a list writes each item as its own SQLParameters element, with no wrapping
    ''' element around them.
    ''' </summary>
    <XmlElement("SQLParameters")> _
    Public Property sqlParameters() As List(Of SqlParameter)
        Get
            Return _sqlParameters
        End Get
        Set(ByVal Value As List(Of SqlParameter))
            _sqlParameters = Value
        End Set
    End Property

    Private _strStoredProcedureName As String
    <XmlElement("strStoredProcedureName")> _
    Public Property strStoredProcedureName() As String
        Get
            Return _strStoredProcedureName
        End Get
        Set(ByVal Value As String)
            _strStoredProcedureName = Value
        End Set
    End Property
End Class
