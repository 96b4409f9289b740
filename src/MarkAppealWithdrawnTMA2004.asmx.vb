Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports torriZa.DB_Access
Imports torriZa.BO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' This web service contains the function to perform mark appeal withdrawn action.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", _
Description:="This web service contains the function to perform mark appeal withdrawn action.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkAppealWithdrawnTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object who contains required information to perform mark appeal withdrawn TMA 2004 action,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform mark appeal withdrawn TMA 2004 action,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function MarkAppealWithdrawnTMA2004(objRequest As MarkAppealWithdrawnTMA2004RequestInfo) As MarkAppealWithdrawnTMA2004ResponseInfo
        ' The constructor sets both strings to empty, so the caller gets empty values rather than
        ' missing ones unless a later step overwrites them.
        Dim objResponse As New MarkAppealWithdrawnTMA2004ResponseInfo()
        Dim objTicket As BO_TicketTMA2004

        ' A new business object is created for each call, and the whole request is handed to it
        ' before its MarkAppealWithdrawnTMA2004 method does the work.
        objTicket = New BO_TicketTMA2004()
        With objTicket
            ' The action method takes no arguments, so the request has to reach it through this
            ' property, which is set before the call.
            .MarkAppealWithdrawnTMA2004RequestInfo = objRequest
            Try
                .MarkAppealWithdrawnTMA2004()
                ' Only the two strings are copied out of the business object's response, so the
                ' returned reply is this method's own instance. If that response property were
                ' Nothing, this access would throw and the catch below would report the exception.
                objResponse.ErrorCode = objTicket.MarkAppealWithdrawnTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.MarkAppealWithdrawnTMA2004ResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Any exception from the action, or from reading its result, lands here.
                ' Err.Number, the Visual Basic error number set for the caught exception, is
                ' stored as text in ErrorCode, and the exception text goes to ErrorMessage, so the
                ' client gets an ordinary reply rather than a fault.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' Clearing the reference has no effect on the reply, which holds only the copied strings.
        objTicket = Nothing
        Return objResponse
    End Function

End Class

''' <summary>
''' This class defines the parameters of the MarkAppealWithdrawnTMA2004ResponseInfo class
''' </summary>
<XmlRoot("MarkAppealWithdrawnTMA2004ResponseInfo")> _
Public Class MarkAppealWithdrawnTMA2004ResponseInfo
    ''' <summary>
    ''' These are the backing fields for the two reply values, and the constructor below starts both
    ''' as empty strings.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    ''' <summary>
    ''' Error Code.
    ''' </summary>
    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Error Description.
    ''' </summary>
    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Intializes a new instance of the MarkAppealWithdrawnTMA2004ResponseInfo class with no data.
    ''' </summary>
    Public Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""

    End Sub
End Class

''' <summary>
''' This is the input for the mark-appeal-withdrawn action, filled by the XML serializer from the
''' message body. Each element name is fixed by its XmlElement attribute, so renaming a property
''' leaves the wire format unchanged, but editing an attribute's name does not.
''' </summary>
<XmlRoot("MarkAppealWithdrawnTMA2004RequestInfo")> _
Public Class MarkAppealWithdrawnTMA2004RequestInfo
    ''' <summary>
    ''' The integer IDs default to 0 and the date to DateTime.MinValue when the client omits their
    ''' elements, so these fields alone cannot tell an omitted element from an explicit 0.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intReasonID As Integer
    ''' <summary>
    ''' Notes stay Nothing when the element is absent, unlike the reply strings, which start empty.
    ''' </summary>
    Private _strNotes As String
    Private _dtEventDateTime As DateTime
    Private _intStageID As Integer

    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantID")> Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("intReasonID")> Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <XmlElement("strNotes")> Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property


End Class
