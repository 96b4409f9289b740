' Issues a permit from the waiting list through a BO_Permit business object. The web method puts
' the caller's request on that object, runs its issue routine, and returns the response object the
' business layer built. If the issue call throws, the method returns a response holding the error
' number and exception message instead, so the failure does not reach the caller as a fault. The
' request and response classes fix the XML element names used on the wire.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization


Namespace WS
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Issue current Permit From Waiting List.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class IssuePermitFromWaitingList
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Issue Permit From Waiting List, In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function IssuePermitFromWaitingList(ByVal objRequest As IssuePermitFromWaitingListRequestInfo) As IssuePermitFromWaitingListResponseInfo

        ' The default response already has empty error strings, so the catch branch only needs to
        ' overwrite them.
        Dim objResponse As New IssuePermitFromWaitingListResponseInfo()
        Dim objIssueNewPermit As New torriZa.BO.BO_Permit()
        With objIssueNewPermit
            ' The request must be assigned before the issue call, because the business object
            ' reads its input from this property.
            .IssuePermitFromWaitingListRequestInfo = objRequest

            Try
                .IssuePermitFromWaitingList()
                ' Replaces the default response with the business object's own response object
                ' instead of copying fields, so the returned values, including any left unset,
                ' come only from the business layer.
                objResponse = objIssueNewPermit.IssuePermitFromWaitingListResponseInfo
            Catch ex As Exception
                ' Err.Number is filled in by the Catch, and its integer value is stored as text in
                ' the String property.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objIssueNewPermit = Nothing
        Return objResponse
    End Function


End Class

<XmlRoot("IssuePermitFromWaitingListResponseInfo")> _
Public Class IssuePermitFromWaitingListResponseInfo

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String

    ''' <summary>
    ''' Empty strings instead of Nothing make XmlSerializer write both elements even when no error
    ''' occurred, because it leaves out null string properties.
    ''' </summary>
    Public Sub New()

        ErrorCode = ""
        ErrorMessage = ""


    End Sub

End Class
''' <summary>
''' Missing XML elements deserialize to type defaults: 0 for the Integer ids, False for the Boolean
''' flag, Nothing for strings, and Date.MinValue for the date fields.
''' </summary>
<XmlRoot("IssuePermitFromWaitingListRequestInfo")> _
Public Class IssuePermitFromWaitingListRequestInfo
    <XmlElement("intPermitID")> _
    Public Property intPermitID() As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
    <XmlElement("strPermitNumber")> _
    Public Property strPermitNumber() As String
    <XmlElement("strReg")> _
    Public Property strReg() As String
    <XmlElement("intPermitTypeId")> _
    Public Property intPermitTypeId() As Integer
    <XmlElement("intPermitZoneId")> _
    Public Property intPermitZoneId() As Integer
    <XmlElement("strMake")> _
    Public Property strMake() As String
    <XmlElement("strModel")> _
    Public Property strModel() As String
    <XmlElement("strColour")> _
    Public Property strColour() As String
    <XmlElement("strVehicleType")> _
    Public Property strVehicleType() As String
    <XmlElement("dtIssueDate")> _
    Public Property dtIssueDate() As Date
    <XmlElement("dtValidUntil")> _
    Public Property dtValidUntil() As Date

    <XmlElement("dtTaxExpiry")> _
    Public Property dtTaxExpiry() As Date
    <XmlElement("dtDOA")> _
    Public Property dtDOA() As Date
    <XmlElement("dtDateandTimeIssued")> _
    Public Property dtDateandTimeIssued() As Date

    <XmlElement("strContactName")> _
    Public Property strContactName() As String
    <XmlElement("strContactAddr1")> _
    Public Property strContactAddr1() As String
    <XmlElement("strContactAddr2")> _
    Public Property strContactAddr2() As String
    <XmlElement("strContactAddr3")> _
    Public Property strContactAddr3() As String
    <XmlElement("strContactAddr4")> _
    Public Property strContactAddr4() As String
    <XmlElement("strContactAddr5")> _
    Public Property strContactAddr5() As String
    <XmlElement("strContactPostCode")> _
    Public Property strContactPostCode() As String
    <XmlElement("strContactPhone")> _
    Public Property strContactPhone() As String

    <XmlElement("strContactCountry")> _
    Public Property strContactCountry() As String

    <XmlElement("strTaxNumber")> _
    Public Property strTaxNumber() As String
    <XmlElement("strReceiptNumber")> _
    Public Property strReceiptNumber() As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
    <XmlElement("strDocumentList")> _
    Public Property strDocumentList() As String
    <XmlElement("bitOverrideAddressQuota")> _
    Public Property bitOverrideAddressQuota() As Boolean
    <XmlElement("intAddressMatchCount")> _
    Public Property intAddressMatchCount() As Integer
    <XmlElement("strEventNotes")> _
    Public Property strEventNotes() As String

    <XmlElement("intStageId")> _
    Public Property intStageId() As Integer
    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer

End Class
End Namespace
