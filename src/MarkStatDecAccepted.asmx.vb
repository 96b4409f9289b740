Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions for Mark Stat Dec Accepted operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class MarkStatDecAccepted
    Inherits System.Web.Services.WebService

    'Receives RequestInfo class object which contains required information to Mark Stat Dec Accepted for the ticket. 
    'In return it will return ResponseInfo class object which will tell whether an operation was successfull, 
    'if not it will return ErrorCode and ErrorMessage.
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Dec Accepted for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkStatDecAccepted(ByVal objRequest As MarkStatDecAcceptedRequestInfo) As MarkStatDecAcceptedResponseInfo
        Dim objResponse As New MarkStatDecAcceptedResponseInfo
        ' Unlike the edit service, this business object is not created in a Using block, so it is
        ' not disposed in this method.
        Dim objBoTick As New torriZa.BO.BO_Ticket
        With objBoTick
            ' Assigned before the Try, so an exception raised here reaches the caller as a SOAP
            ' fault.
            .MarkStatDecAcceptedRequestInfo = objRequest
            Try

                ' The outcome is written to the business object's MarkStatDecAcceptedResponseInfo,
                ' which is read on the next lines.
                .MarkStatDecAccepted()

                objResponse.ErrorCode = objBoTick.MarkStatDecAcceptedResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBoTick.MarkStatDecAcceptedResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The Err number is stored in the String ErrorCode as its decimal text, alongside
                ' the exception message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' This only clears the local reference; the object is not disposed here.
        objBoTick = Nothing

        Return objResponse
    End Function

End Class

<XmlRoot("MarkStatDecAcceptedRequestInfo")> Public Class MarkStatDecAcceptedRequestInfo
    ''' <summary>
    ''' The stage ID is held internally as text, while the public property exposes it as an Integer.
    ''' </summary>
    Private _intStageID As String

    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            ' CInt turns the stored text back into a number. Setting 7 stores "7" and reading
            ' returns 7. If the property was never set, the field is Nothing, which converts to 0.
            Return CInt(_intStageID)
        End Get
        Set(ByVal value As Integer)
            ' XmlSerializer calls this setter when it reads the element, so the field is filled
            ' from the request XML as text.
            _intStageID = CStr(value)
        End Set
    End Property
    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
    <XmlElement("strNotes")> Public Property strNotes() As String
    <XmlElement("intReasonID")> Public Property intReasonID() As Integer
End Class
<XmlRoot("MarkStatDecAcceptedResponseInfo")> Public Class MarkStatDecAcceptedResponseInfo
    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
End Class
