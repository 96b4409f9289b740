' Exposes a single SOAP web method that hands a restart request for a ticket to a BO_Ticket
' business object. The deserialized RestartStateRequestInfo is set on the object and RestartState
' is called. ErrorCode and ErrorMessage are then copied from the object's RestartStateResponseInfo
' into a fresh reply. An exception thrown by the call, or by reading its response, is caught and
' returned through those same two fields.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Xml.Serialization.XmlRoot("RestartStateResponseInfo")>
Public Class RestartStateResponseInfo

    Private _ErrorCode As String

    Private _ErrorMessage As String

    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set
            Me._ErrorCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            Me._ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Both strings start empty so the reply always contains ErrorCode and ErrorMessage elements;
    ''' XmlSerializer would omit them if they were Nothing.
    ''' </summary>
    Public Sub New()

        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class


''' <summary>
''' Request body filled by XmlSerializer. Integer IDs missing from the XML arrive as 0 and strings
''' as Nothing; nothing here validates them.
''' </summary>
<System.Xml.Serialization.XmlRoot("RestartStateRequestInfo")>
Public Class RestartStateRequestInfo

    Private _intTicketID As Integer

    Private _intAttendantID As Integer

    Private _strNotes As String

    ''' <summary>
    ''' dtEventDateTime and dtNextStateDate are value types, so an absent element leaves
    ''' Date.MinValue; no ordering between the two dates is checked.
    ''' </summary>
    Private _dtEventDateTime As Date

    Private _strStateName As String

    Private _dtNextStateDate As Date

    Private _intStageID As Integer

    ''' <summary>
    ''' strReturnDateFormat is carried as text only. This class never applies it to either Date, and
    ''' XmlSerializer writes both in xs:dateTime form regardless.
    ''' </summary>
    Private _strReturnDateFormat As String

    Private _intReasonID As Integer

    Private _intUserAssignedTo As Integer

    Private _nvLocaleID As String

    <System.Xml.Serialization.XmlElementAttribute("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set
            Me._intTicketID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set
            Me._intAttendantID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("strNotes")>
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set
            Me._strNotes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return Me._dtEventDateTime
        End Get
        Set
            Me._dtEventDateTime = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("strStateName")>
    Public Property strStateName() As String
        Get
            Return Me._strStateName
        End Get
        Set
            Me._strStateName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("dtNextStateDate")>
    Public Property dtNextStateDate() As Date
        Get
            Return Me._dtNextStateDate
        End Get
        Set
            Me._dtNextStateDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set
            Me._intStageID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("strReturnDateFormat")>
    Public Property strReturnDateFormat() As String
        Get
            Return Me._strReturnDateFormat
        End Get
        Set
            Me._strReturnDateFormat = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set
            Me._intReasonID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intUserAssignedTo")>
    Public Property intUserAssignedTo() As Integer
        Get
            Return Me._intUserAssignedTo
        End Get
        Set
            Me._intUserAssignedTo = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set
            Me._nvLocaleID = value
        End Set
    End Property

    Public Sub New()
    End Sub
End Class

''' <summary>
''' The Namespace qualifies every SOAP element of the service, so changing it breaks proxies
''' generated against it.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.enforcement.example/", Description:="This web service contains the function to perform restart state action on selected Ticket."),
 Microsoft.VisualBasic.CompilerServices.DesignerGenerated,
 System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class RestartState
    Inherits System.Web.Services.WebService

    <System.Web.Services.WebMethod(Description:=
        "Web service method to perform ticket current state restart action , that " +
        "Receives RequestInfo class object who contains required information to peform restart state action on ticket," +
        "In return it will send ResponseInfo class object which will tell whether an operation is successfull ," +
        "if not it will return errorCode and errorMessage.")>
    Public Function RestartState(ByVal objRequest As RestartStateRequestInfo) As RestartStateResponseInfo
        Dim objResponse As New RestartStateResponseInfo
        Dim ObjDBops As New torriZa.BO.BO_Ticket
        With ObjDBops
            ' Set before RestartState runs, since the call takes no arguments. Because this line
            ' is outside the Try, a failure here surfaces as a SOAP fault rather than an error
            ' response.
            .RestartStateRequestInfo = objRequest
            Try
                .RestartState()
                ' Only the two outcome fields are copied. A Nothing RestartStateResponseInfo makes
                ' this line throw a NullReferenceException, which the Catch reports.
                objResponse.ErrorCode = ObjDBops.RestartStateResponseInfo.ErrorCode
                objResponse.ErrorMessage = ObjDBops.RestartStateResponseInfo.ErrorMessage
            Catch ex As Exception

                ' Err.Number, set by the Visual Basic runtime from the exception, is converted to
                ' a String, so 5 becomes "5". Both fields are overwritten, so a code copied before
                ' the failure is not mixed with a later message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try
        End With
        ' Clears the local reference only; Dispose is not called.
        ObjDBops = Nothing

        Return objResponse
    End Function

End Class
