Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO
Imports System.Xml.Serialization


<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Evidence Pack.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class EvidencePack
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Hands the request to a new BO_Ticket, runs its EvidencePack, and copies the ErrorCode and
    ''' ErrorMessage that the business object left in its own EvidencePackResponseInfo. If the call
    ''' throws, the exception's message is returned instead, so a caller always gets a response
    ''' object and never a SOAP fault from this method.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to record an appeal Evidence Pack. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Function EvidencePack(ByVal objRequest As EvidencePackRequestInfo) As EvidencePackResponseInfo
        Dim objEvidencePackResponseInfo As New EvidencePackResponseInfo
        Dim objBO_Ticket As New BO_Ticket
        With objBO_Ticket
            ' The request has to be set before EvidencePack runs, because the business object
            ' reads it from this property rather than taking a parameter.
            .EvidencePackRequestInfo = objRequest
            Try
                .EvidencePack()
                ' Inside the With block, objBO_Ticket is the same object that handled the call, so
                ' this reads the result it just wrote.
                objEvidencePackResponseInfo.ErrorCode = objBO_Ticket.EvidencePackResponseInfo.ErrorCode
                objEvidencePackResponseInfo.ErrorMessage = objBO_Ticket.EvidencePackResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is an Integer mapped from the exception, and assigning it to the
                ' String property turns it into text.
                objEvidencePackResponseInfo.ErrorCode = Err.Number
                objEvidencePackResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ' This only drops the reference; the business object is not disposed here.
        objBO_Ticket = Nothing
        Return objEvidencePackResponseInfo
    End Function

End Class

''' <summary>
''' Each XmlElement name is fixed by its attribute, so renaming a property does not change the
''' element that callers send. Missing elements leave the defaults: 0 for integers, False for flags
''' and Date.MinValue for plain dates.
''' </summary>
<XmlRootAttribute("EvidencePackRequestInfo")>
Public Class EvidencePackRequestInfo
    <XmlElement("intAttendantId")>
    Public Property intAttendantId As Integer
    <XmlElement("intTicketID")>
    Public Property intTicketID As Integer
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
    <XmlElement("intOperationId")>
    Public Property intOperationId As Integer
    <XmlElement("bitPayment")>
    Public Property bitPayment As Boolean
    <XmlElement("bitEvidA")>
    Public Property bitEvidA As Boolean
    <XmlElement("bitEvidB")>
    Public Property bitEvidB As Boolean
    <XmlElement("bitEvidC")>
    Public Property bitEvidC As Boolean
    <XmlElement("bitEvidD")>
    Public Property bitEvidD As Boolean
    <XmlElement("bitEvidE")>
    Public Property bitEvidE As Boolean
    <XmlElement("bitEvidF")>
    Public Property bitEvidF As Boolean
    <XmlElement("bitEvidG")>
    Public Property bitEvidG As Boolean
    <XmlElement("bitEvidH")>
    Public Property bitEvidH As Boolean
    <XmlElement("bitEvidI")>
    Public Property bitEvidI As Boolean
    <XmlElement("bitEvidJ")>
    Public Property bitEvidJ As Boolean
    <XmlElement("nvCaseNumber")>
    Public Property nvCaseNumber As String
    ''' <summary>
    ''' Because the type is Nullable, an absent hearing date stays Nothing instead of becoming
    ''' Date.MinValue.
    ''' </summary>
    <XmlElement("dtCaseHearingdt")>
    Public Property dtCaseHearingdt As Nullable(Of DateTime)
    <XmlElement("nvAppellantAddressType")>
    Public Property nvAppellantAddressType As String
    <XmlElement("nvSelectedName")>
    Public Property nvSelectedName As String
    <XmlElement("nvTypeOfAppeal")>
    Public Property nvTypeOfAppeal As String
    <XmlElement("nvAppellantSurname")>
    Public Property nvAppellantSurname As String
    <XmlElement("nvAppellantInitials")>
    Public Property nvAppellantInitials As String
    ''' <summary>
    ''' The attachment is carried as a string rather than a byte array, so it arrives as text in the
    ''' XML.
    ''' </summary>
    <XmlElement("binAttachement")>
    Public Property binAttachement As String
    <XmlElement("nvOriginalFileName")>
    Public Property nvOriginalFileName As String
End Class

''' <summary>
''' Both fields stay Nothing until they are set, and members that are Nothing are left out of the
''' serialized reply.
''' </summary>
<XmlRootAttribute("EvidencePackResponseInfo")>
Public Class EvidencePackResponseInfo
    <XmlElement("ErrorCode")>
    Public Property ErrorCode As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage As String
End Class
