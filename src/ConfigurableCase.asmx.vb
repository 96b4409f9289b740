Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.DAL
Imports torriZa.BO
Imports System.Web
Imports System.Xml.Serialization
Imports System.Xml


<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Configurable Case.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ConfigurableCase
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Configurable Mark. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Function ConfigurableCase(ByVal objRequest As ConfigurableCaseRequestInfo) As ConfigurableCaseResponseInfo
        Dim objConfigurableCaseResponseInfo As New ConfigurableCaseResponseInfo
        ' A new BO_Case per call keeps request and response state apart between concurrent
        ' requests. Only BO_Case's shared lock object is common to them.
        Dim objBO_Case As New BO_Case
        With objBO_Case
            ' If the client sends no request body, objRequest is Nothing. Reading intOperationId
            ' then throws a NullReferenceException, which the Catch below turns into an error
            ' response.
            .ConfigurableCaseRequestInfo = objRequest
            Try
                ' Operation 701 goes through the existence check with source type "0". For
                ' example, with matching event rows the result is "003"/"ValidateAppeal" and the
                ' procedure never runs. Every other operation ID calls the procedure directly.
                If (.ConfigurableCaseRequestInfo.intOperationId = 701) Then
                    .validateEventDetailsByObjectId("0")
                Else
                    .ConfigurableCase()
                End If
                ' BO_Case catches SqlException itself, so these copies also run after a database
                ' error and carry its mapped code. Only other exceptions reach the Catch.
                objConfigurableCaseResponseInfo.ErrorCode = objBO_Case.ConfigurableCaseResponseInfo.ErrorCode
                objConfigurableCaseResponseInfo.ErrorMessage = objBO_Case.ConfigurableCaseResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The runtime's Err.Number for the caught exception is stored as text, next to the
                ' exception message.
                objConfigurableCaseResponseInfo.ErrorCode = Err.Number
                objConfigurableCaseResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Case = Nothing
        Return objConfigurableCaseResponseInfo
    End Function

End Class

''' <summary>
''' Missing Integer and Boolean elements deserialize as 0 and False. BO_Case then sends 0 as NULL
''' for intUserAssignedTo and intReasonID, and any non-positive intContactID as NULL. nvCaseDate is
''' Nullable, so a missing element yields Nothing, which BO_Case also sends as NULL.
''' </summary>
<XmlRootAttribute("ConfigurableCaseRequestInfo")>
Public Class ConfigurableCaseRequestInfo
    <XmlElement("intContactID")>
    Public Property intContactID As Integer
    <XmlElement("intCaseTypeID")>
    Public Property intCaseTypeID As Integer
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID As String
    <XmlElement("nvCaseDate")>
    Public Property nvCaseDate As Nullable(Of DateTime)
    <XmlElement("nvCaseNumber")>
    Public Property nvCaseNumber As String
    <XmlElement("intAttendantId")>
    Public Property intAttendantId As Integer
    <XmlElement("intTicketID")>
    Public Property intTicketID As Integer
    <XmlElement("intUserAssignedTo")>
    Public Property intUserAssignedTo As Integer
    <XmlElement("intStageID")>
    Public Property intStageID As Integer
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime As Date
    <XmlElement("strNotes")>
    Public Property strNotes As String
    <XmlElement("intReasonID")>
    Public Property intReasonID As Integer
    <XmlElement("nvStatus")>
    Public Property nvStatus As String
    <XmlElement("nvDesc")>
    Public Property nvDesc As String
    <XmlElement("intEventTypeID")>
    Public Property intEventTypeID As Integer
    <XmlElement("intEventDescID")>
    Public Property intEventDescID As Integer
    <XmlElement("intNextStageID")>
    Public Property intNextStageID As Integer
    <XmlElement("bitSaveStageID")>
    Public Property bitSaveStageID As Boolean
    <XmlElement("bitPayment")>
    Public Property bitPayment As Boolean
    <XmlElement("intOperationId")>
    Public Property intOperationId As Integer
End Class

''' <summary>
''' Neither property has a default. Both serialize as absent elements when nothing assigns them.
''' </summary>
<XmlRootAttribute("ConfigurableCaseResponseInfo")>
Public Class ConfigurableCaseResponseInfo
    <XmlElement("ErrorCode")>
    Public Property ErrorCode As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage As String
End Class
