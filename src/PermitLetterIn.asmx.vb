Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://www.parking-services.example/", Description:="This web service contains the functions to perform the Permit Letter In action.")>
Public Class PermitLetterIn
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' WebMethod to perform Permit Letter In action.
    ''' </summary>
    ''' <param name="objRequest"></param>
    ''' <returns>
    ''' If successfully performed then errorcode will be 0 and errormessage will be empty otherwise errorcode and errormessage will be returned.
    ''' </returns>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Permit Letter In action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function addToDocuments(ByVal objRequest As PermitLetterInRequestInfo) As PermitLetterInResponseInfo

        '' Instantaites new request object.
        Dim objResponse As New PermitLetterInResponseInfo

        '' Instantaites new permit object.
        Using oPermit As New BO_Permit

            ' Using disposes the BO_Permit on every exit, including after an exception has been
            ' caught inside.
            With oPermit

                '' Set request to BO PermitletterInRequestInfo property.
                .PermitletterInRequestInfo = objRequest

                ' The constructor and the request assignment above sit outside the Try, so their
                ' exceptions are not turned into an error response.
                Try

                    '' Call BO method to perform Permit Letter In action.
                    .PermitLetterIn()

                    '' if operation was successfully done. 
                    ''Set response to the ResponseInfo class object's properties.
                    objResponse.ErrorCode = oPermit.PermitletterInResponseInfo.ErrorCode
                    objResponse.ErrorMessage = oPermit.PermitletterInResponseInfo.ErrorMessage

                Catch ex As Exception

                    '' Set error occur and exception message to the ResponseInfo class objects properties.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message

                End Try

            End With

        End Using

        '' Retuns holds ResponseInfo class objects.
        Return objResponse

    End Function

End Class

'' <summary>
'' The 'PermitLetterInRequestInfo' Class is used to holds information requested from API.
'' </summary>
<XmlRoot("PermitLetterInRequestInfo")>
Public Class PermitLetterInRequestInfo

    '' Declare public member for use when API request an object.
    <XmlElement("intPermitID")> Public Property intPermitID As Integer

    ''' <summary>
    ''' Integer and date elements absent from the request arrive as 0 and Date.MinValue, and absent
    ''' strings arrive as Nothing.
    ''' </summary>
    <XmlElement("intAttendantId")> Public Property intAttendantId As Integer

    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime As Date

    <XmlElement("intStageID")> Public Property intStageID As Integer

    <XmlElement("ntxtNotes")> Public Property ntxtNotes As String

    <XmlElement("nvOriginalFilePath")> Public Property nvOriginalFilePath As String

    <XmlElement("nvDocument")> Public Property nvDocument As String

    <XmlElement("intReasonID")> Public Property intReasonID As Integer

    <XmlElement("intAssignedTo")> Public Property intAssignedTo As Integer

End Class

'' <summary>
'' The 'PermitLetterInResponseInfo' Class is used to store info for response back to API.
'' </summary>
<XmlRoot("PermitLetterInResponseInfo")>
Public Class PermitLetterInResponseInfo

    '' Declare public member for use when API request an object.
    <XmlElement("ErrorCode")> Public Property ErrorCode As String
    ''' <summary>
    ''' Unlike the other response classes, these have no empty-string default, so they stay Nothing
    ''' until assigned.
    ''' </summary>
    <XmlElement("ErrorMessage")> Public Property ErrorMessage As String

End Class
