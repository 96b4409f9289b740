' Runs the Letter In action on a ticket through a BO_Ticket business object that is disposed at
' the end of each call. The web method is named addToDocuments, so clients call it by that name,
' while the business routine it runs is letterIn. The request is assigned first, the action runs,
' and the business layer's error code and message are copied into the returned response. An
' exception from the action becomes an error response holding the error number and exception
' message.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace WS
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the Letter In action.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class LetterIn
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Letter In action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function addToDocuments(objRequest As torriZa.WS.letterInRequestInfo) As torriZa.WS.letterInResponseInfo
        Dim objResponse As New letterInResponseInfo()
        ' Disposal happens after the response is filled, whether the action succeeded or threw.
        Using objBOTicket As New torriZa.BO.BO_Ticket()
            With objBOTicket
                .letterInRequestInfo = objRequest
                Try
                    .letterIn()

                    objResponse.ErrorCode = objBOTicket.letterInResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objBOTicket.letterInResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' The integer error number is stored as text in ErrorCode.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With

        End Using

        Return objResponse
    End Function
End Class


<XmlRoot("letterInRequestInfo")> _
Public Class letterInRequestInfo
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
    <XmlElement("ntxtNotes")> _
    Public Property ntxtNotes() As String
    <XmlElement("nvOriginalFilePath")> _
    Public Property nvOriginalFilePath() As String
    <XmlElement("nvDocument")> _
    Public Property nvDocument() As String
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
    <XmlElement("intAssignedTo")> _
    Public Property intAssignedTo() As Integer
    ''' <summary>
    ''' bitLetterHold and DaysHold arrive as False and 0 when the client leaves them out.
    ''' </summary>
    <XmlElement("bitLetterHold")> _
    Public Property bitLetterHold() As Boolean
    <XmlElement("DaysHold")> _
    Public Property DaysHold() As Integer

End Class
''' <summary>
''' Without a constructor, a response whose fields are never set leaves out both elements when
''' serialized.
''' </summary>
<XmlRoot("letterInResponseInfo")> _
Public Class letterInResponseInfo
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
End Class
End Namespace
