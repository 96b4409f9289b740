Imports System.Web.Services
Imports System.ComponentModel
Imports torriZa.BO
Imports torriZa.DAL
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization


''' <summary>
''' The description mentions adding notes, but the single web method forwards a driver or
''' correspondence address change to BO_Ticket.
''' </summary>
<WebService(Namespace:="http://tickets.example/", Description:="This web service contains the function to Add Notes  to selected PCN.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ChangeDriverOrCorrespondenceAddress
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Web service used to Add Notes for the PCN selected , that Receives RequestInfo class object who contains required information to add notes,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function dm(objRequest As ChangeDriverOrCorrespondenceAddressRequestInfo) As ChangeDriverOrCorrespondenceAddressResponseInfo
        Dim objResponse As New ChangeDriverOrCorrespondenceAddressResponseInfo
        Dim objGherkin As New BO_Ticket

        With objGherkin
            ' The request goes onto the business object before the call, because
            ' ChangeDriverOrCorrespondenceAddress takes no arguments.
            .ChangeDriverOrCorrespondenceAddressRequestInfo = objRequest
            Try
                .ChangeDriverOrCorrespondenceAddress()
                ' The caller sees whatever ErrorCode the business object leaves. On a new
                ' response, both fields start as empty strings.
                objResponse.ErrorCode = objGherkin.ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorCode
                objResponse.ErrorMessage = objGherkin.ChangeDriverOrCorrespondenceAddressResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Any exception becomes an error response rather than a SOAP fault. Err.Number
                ' holds the VB error number for the caught exception, so it is returned as text.
                objResponse.ErrorCode = CStr(Err.Number)
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objGherkin = Nothing
        Return objResponse
    End Function
End Class


''' <summary>
''' The response information class for ChangeDriverOrCorrespondenceAddress
''' </summary>
''' <remarks></remarks>
<XmlRoot("ChangeDriverOrCorrespondenceAddressResponseInfo")>
Public Class ChangeDriverOrCorrespondenceAddressResponseInfo
    ''' <summary>
    ''' ErrorCode and ErrorMessage default to empty strings, so XmlSerializer writes both elements
    ''' even when nothing set them; a Nothing value would drop the element.
    ''' </summary>
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode As String = ""
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage As String = ""

End Class

''' <summary>
''' The Request information class for ChangeDriverOrCorrespondenceAddress
''' </summary>
''' <remarks></remarks>
<XmlRoot("ChangeDriverOrCorrespondenceAddressRequestInfo")> _
Public Class ChangeDriverOrCorrespondenceAddressRequestInfo
    ''' <summary>
    ''' Each property maps to an XML element of the same name. When an element is missing from the
    ''' request, integers stay 0, the date stays Date.MinValue and strings stay Nothing.
    ''' </summary>
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
    <XmlElement("strNewName")> _
    Public Property strNewName() As String
    <XmlElement("strNewAddress1")> _
    Public Property strNewAddress1() As String
    <XmlElement("strNewAddress2")> _
    Public Property strNewAddress2() As String
    <XmlElement("strNewAddress3")> _
    Public Property strNewAddress3() As String
    <XmlElement("strNewAddress4")> _
    Public Property strNewAddress4() As String
    <XmlElement("strNewAddress5")> _
    Public Property strNewAddress5() As String
    <XmlElement("strNewPostcode")> _
    Public Property strNewPostcode() As String
    <XmlElement("strNewCountry")> _
    Public Property strNewCountry() As String
    <XmlElement("strOldDetails")> _
    Public Property strOldDetails() As String
    ''' <summary>
    ''' This XML is carried as a string value, so it arrives escaped inside the element rather than
    ''' as child nodes.
    ''' </summary>
    <XmlElement("strXMLAdditionalInfo")> _
    Public Property strXMLAdditionalInfo() As String

End Class
