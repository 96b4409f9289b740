Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.EventManagement
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Publishes one SOAP operation that forwards a ticket request to BO_TicketTMA2004 and relays that
''' class's error fields.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the functions for Return From Stat Dec Rejected TMA 2004 operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class ReturnFromStatDecRejectedTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The request is attached to a new BO_TicketTMA2004, and ReturnFromStatDecRejectedTMA2004 is
    ''' called on it. Its ErrorCode and ErrorMessage are then copied into a response owned by this
    ''' method. Exceptions inside the Try come back as error fields rather than SOAP faults.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Return From Stat Dec Rejected TMA 2004 action for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function ReturnFromStatDecRejectedTMA2004(ByVal objRequest As ReturnFromStatDecRejectedTMA2004RequestInfo) As ReturnFromStatDecRejectedTMA2004ResponseInfo

        Dim objResponse As New ReturnFromStatDecRejectedTMA2004ResponseInfo()
        Dim BO As New BO_TicketTMA2004()

        With BO
            ' This must be assigned before the parameterless call below reads it. The assignment
            ' is outside the Try, so a failure here is not converted into an error response.
            .ReturnFromStatDecRejectedTMA2004RequestInfo = objRequest
            Try
                .ReturnFromStatDecRejectedTMA2004()
                ' The fields are copied rather than the instance being shared. A Nothing response
                ' object on the business side throws here and is then reported through the Catch
                ' branch.
                objResponse.ErrorCode = BO.ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = BO.ReturnFromStatDecRejectedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The Integer error number is converted to a string, so 5 becomes "5".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        BO = Nothing
        Return objResponse
    End Function

End Class

''' <summary>
''' No field has an initializer. An omitted element leaves 0, Nothing or DateTime.MinValue.
''' </summary>
<XmlRoot("ReturnFromStatDecRejectedTMA2004RequestInfo")> _
Public Class ReturnFromStatDecRejectedTMA2004RequestInfo

    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As Integer
    ''' <summary>
    ''' A separate element from intStageID, so a request can carry both a current stage and a new
    ''' stage. Omitting it leaves 0.
    ''' </summary>
    Private _intnewStageID As Integer
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer

    ''' <summary>
    ''' XML element names are case-sensitive, so callers must send intAttendantId. An element
    ''' spelled intAttendantID is treated as unknown and ignored, which leaves the value 0.
    ''' </summary>
    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer

        Get
            Return _intAttendantID
        End Get

        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set

    End Property

    <XmlElement("intTicketID")> Public Property intTicketID() As Integer

        Get
            Return _intTicketID
        End Get

        Set(ByVal Value As Integer)
            _intTicketID = Value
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

    <XmlElement("intnewStageID")> Public Property intnewStageID() As Integer

        Get
            Return _intnewStageID
        End Get

        Set(ByVal Value As Integer)
            _intnewStageID = Value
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

    <XmlElement("strNotes")> Public Property strNotes() As String

        Get
            Return _strNotes
        End Get

        Set(ByVal Value As String)
            _strNotes = Value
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

End Class

''' <summary>
''' Both fields start as Nothing. XmlSerializer omits Nothing strings by default, so the elements
''' appear only when a value has been copied in.
''' </summary>
<XmlRoot("ReturnFromStatDecRejectedTMA2004ResponseInfo")> _
Public Class ReturnFromStatDecRejectedTMA2004ResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")> Public Property ErrorCode() As String

        Get
            Return _ErrorCode
        End Get

        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set

    End Property

    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String

        Get
            Return _ErrorMessage
        End Get

        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set

    End Property

End Class
