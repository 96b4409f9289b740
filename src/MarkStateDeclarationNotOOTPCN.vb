' Exposes a SOAP web method that marks a statutory declaration out-of-time as accepted for a
' ticket. It sets the request on torriZa.BO.BO_Ticket, runs that object's MarkStatDecOOTAccepted,
' then copies the error code and message from the object's own response into a new one. The
' request class carries the attendant, ticket, stage, event time, notes and reason for the
' business layer. The response class has no constructor, so its fields begin as Nothing until the
' web method assigns them.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Web.Services

<System.Web.Services.WebServiceBinding(conformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.Web.Services.WebService(Namespace:="http://www.parkingservices.example/", _
                                Description:="This web service contains the functions for Mark Stat Dec OOT Accepted operation.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkStatDecOOTAccepted
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Both response fields are assigned on every path that returns: by the read-back after a
    ''' successful call, or by the Catch when the call or read-back throws.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Dec OOT Accepted for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkStatDecOOTAccepted(ByVal objRequest As MarkStatDecOOTAcceptedRequestInfo) As MarkStatDecOOTAcceptedResponseInfo

        Dim objResponse As New MarkStatDecOOTAcceptedResponseInfo()
        Dim objTicket As torriZa.BO.BO_Ticket

        objTicket = New torriZa.BO.BO_Ticket

        With objTicket
            ' The request is attached outside the Try, so a failure while setting it propagates to
            ' the SOAP caller.
            .MarkStatDecOOTAcceptedRequestInfo = objRequest
            Try
                .MarkStatDecOOTAccepted()
                objResponse.ErrorCode = objTicket.MarkStatDecOOTAcceptedResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.MarkStatDecOOTAcceptedResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number gives the runtime's VB error number for the exception, converted
                ' implicitly to String.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objTicket = Nothing

        Return objResponse

    End Function

End Class



''' <summary>
''' XmlSerializer maps each property to the element named in its attribute. Absent elements leave 0,
''' DateTime.MinValue or Nothing.
''' </summary>
<System.Xml.Serialization.XmlRoot("MarkStatDecOOTAcceptedRequestInfo")> _
Public Class MarkStatDecOOTAcceptedRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer

    <System.Xml.Serialization.XmlElement("intAttendantId")> _
Public Property intAttendantId() As Integer
        Get
            intAttendantId = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intTicketID")> _
  Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
       Public Property dtEventDateTime() As DateTime
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("strNotes")> _
     Public Property strNotes() As String
        Get
            strNotes = _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intReasonID")> _
   Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

End Class

''' <summary>
''' Without a constructor, an unset property is Nothing and XmlSerializer leaves its element out of
''' the response.
''' </summary>
<System.Xml.Serialization.XmlRoot("MarkStatDecOOTAcceptedResponseInfo")> _
Public Class MarkStatDecOOTAcceptedResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <System.Xml.Serialization.XmlElement("ErrorCode")> _
   Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

End Class
