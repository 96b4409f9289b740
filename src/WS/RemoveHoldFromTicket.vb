' Removes a hold from a ticket through a BO_Ticket business object that lives only for the length
' of the call. The request is placed on the business object, its remove routine runs, and the
' error code and message from its response are copied into a new response. An exception from the
' remove call is turned into an error response instead.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace WS
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Remove Hold from Ticket.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class RemoveHoldFromTicket
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Remove Hold From Ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function RemoveHoldFromTicket(ByVal objRequest As torriZa.WS.RemoveHoldFromTicketRequestInfo) As RemoveHoldFromTicketResponseInfo
        Dim objRemove As New RemoveHoldFromTicketResponseInfo()
        ' Using disposes the business object after the response fields are copied, on both the
        ' success and the caught-exception path.
        Using objBOTicket As New torriZa.BO.BO_Ticket()
        With objBOTicket
            .RemoveHoldFromTicketRequestInfo = objRequest
            Try
                .RemoveHoldFromTicket()

                objRemove.ErrorCode = objBOTicket.RemoveHoldFromTicketResponseInfo.ErrorCode
                objRemove.ErrorMessage = objBOTicket.RemoveHoldFromTicketResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The error number is stored as text in ErrorCode.
                objRemove.ErrorCode = Err.Number
                objRemove.ErrorMessage = ex.Message
            End Try
        End With
        End Using

        Return objRemove

    End Function

End Class
<XmlRoot("RemoveHoldFromTicketRequestInfo")> _
Public Class RemoveHoldFromTicketRequestInfo
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer

    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer

    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date

    ''' <summary>
    ''' dtNextStageDate is deserialized to Date.MinValue when the element is absent.
    ''' </summary>
    <XmlElement("dtNextStageDate")> _
    Public Property dtNextStageDate() As Date

    <XmlElement("strNotes")> _
    Public Property strNotes() As String

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
End Class
''' <summary>
''' With no constructor, both properties stay Nothing unless set, and XmlSerializer then leaves out
''' their elements.
''' </summary>
<XmlRoot("RemoveHoldFromTicketResponseInfo")> _
Public Class RemoveHoldFromTicketResponseInfo
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
End Class
End Namespace
