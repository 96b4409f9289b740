' Runs the Mark Notice Of Acceptance Ready TMA 2004 action through a BO_TicketTMA2004 business
' object. The request is assigned to that object, its action method runs, and only the error code
' and message of its response are copied into a fresh response. If the call throws, the
' exception's error number and message fill that response instead.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace WS
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to perform Mark Notice Of Acceptance Ready TMA 2004 action on selected ticket.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkNoticeOfAcceptanceReadyTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Mark Notice Of Acceptance Ready TMA 2004,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function MarkNoticeOfAcceptanceReadyTMA2004(ByVal objRequest As MarkNoticeOfAcceptanceReadyTMA2004RequestInfo) As MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo
        Dim objResponse As New MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo()
        Dim objMarkNoticeOfAcceptanceReadyTMA2004 As New torriZa.BO.BO_TicketTMA2004()
        With objMarkNoticeOfAcceptanceReadyTMA2004
            .MarkNoticeOfAcceptanceReadyTMA2004RequestInfo = objRequest
            Try
                .MarkNoticeOfAcceptanceReadyTMA2004()
                ' Only the two error fields are copied, so the returned object is always the one
                ' created here and never the business object's own response.
                objResponse.ErrorCode = objMarkNoticeOfAcceptanceReadyTMA2004.MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objMarkNoticeOfAcceptanceReadyTMA2004.MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The integer error number becomes text when it is stored in ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objMarkNoticeOfAcceptanceReadyTMA2004 = Nothing
        Return objResponse
    End Function
End Class
<XmlRoot("MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo")> _
Public Class MarkNoticeOfAcceptanceReadyTMA2004ResponseInfo

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String

    ''' <summary>
    ''' Empty defaults make XmlSerializer write both elements, because it leaves out null strings.
    ''' </summary>
    Public Sub New()

        ErrorCode = ""
        ErrorMessage = ""


    End Sub

End Class
''' <summary>
''' An omitted dtEventDateTime arrives as Date.MinValue and omitted ids arrive as 0, so the business
''' layer sees those values rather than an error.
''' </summary>
<XmlRoot("MarkNoticeOfAcceptanceReadyTMA2004RequestInfo")> _
Public Class MarkNoticeOfAcceptanceReadyTMA2004RequestInfo
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
    <XmlElement("intReasonId")> _
    Public Property intReasonId() As Integer
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer

End Class
End Namespace
