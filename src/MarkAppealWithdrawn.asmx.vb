Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

<WebService(Namespace:="http://www.parking-services.example/", Description:="This web service contains the function to perform mark appeal withdrawn action.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkAppealWithdrawn
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Inside this class the name Err refers to this property, not the Visual Basic Err object,
    ''' which is why the Catch below reads Information.Err.
    ''' </summary>
    Public Property Err As Object

    ''' <summary>
    ''' The 'dv()' WebMethod declared Microsoft.VisualBasic.CompilerServices.DesignerGenerated
    ''' </summary>
    ''' <param name="objRequest"></param>
    ''' <returns>
    ''' reurn instance of class MarkAppealWithdrawnResponseInfo
    ''' </returns>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform mark appeal withdrawn action,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function dv(ByVal objRequest As MarkAppealWithdrawnRequestInfo) As MarkAppealWithdrawnResponseInfo

        Dim objResponse As New MarkAppealWithdrawnResponseInfo '' Declaration of MarkAppealWithdrawnResponseInfo class object to send response info to API

        Dim objTicket As New BO_Ticket '' Declaration of BO_Ticket class object

        With objTicket

            '' Setting up public members and setting request object 
            .MarkAppealWithdrawnRequestInfo = objRequest
            ' Only the BO call and the copying of its result are inside the Try. An exception
            ' there becomes an error code and message in the response instead of a SOAP fault.
            Try
                '' Calling BO function for performing tha Mark Appeal Withdrawn Action
                .MarkAppealWithdrawn()

                '' If function successful then below code will add response parameters to response info object
                ''     1) ErrorCode    : It holds the Error code (indicate status of function).
                ''     2) ErrorMessage : it holds the error message similar to error code.
                objResponse.ErrorCode = objTicket.MarkAppealWithdrawnResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.MarkAppealWithdrawnResponseInfo.ErrorMessage

            Catch objExp As Exception '' catch the exceptions

                '' Adding response parameters to response info object for the function interuppted due to code exceptions.
                objResponse.ErrorCode = Information.Err.Number
                objResponse.ErrorMessage = objExp.Message

            End Try

        End With

        objTicket = Nothing

        '' Return the object.
        Return objResponse

    End Function

End Class

'' <summary>
'' The 'MarkAppealWithdrawnRequestInfo' class is used to get information from the user for the the mark appeal withdrawn action
'' </summary>
<XmlRoot("MarkAppealWithdrawnRequestInfo")>
Public Class MarkAppealWithdrawnRequestInfo

    ''' <summary>
    ''' Elements missing from the request leave the integers at 0 and the date at Date.MinValue,
    ''' since none of these types can be null.
    ''' </summary>
    <XmlElement("intTicketID")> Public Property intTicketID As Integer
    <XmlElement("intAttendantID")> Public Property intAttendantID As Integer
    <XmlElement("intReasonID")> Public Property intReasonID As Integer
    <XmlElement("strNotes")> Public Property strNotes As String
    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime As Date
    <XmlElement("intStageID")> Public Property intStageID As Integer

End Class

'' <summary>
'' The 'MarkAppealWithdrawnResponseInfo' class is used to store information after processing of the mark appeal withdrawn
''  and this class information will be return to Web API..
'' </summary>
<XmlRoot("MarkAppealWithdrawnResponseInfo")>
Public Class MarkAppealWithdrawnResponseInfo

    ''' <summary>
    ''' The empty-string default means a new response never holds Nothing here before it is filled.
    ''' </summary>
    <XmlElement("ErrorCode")> Public Property ErrorCode As String = ""
    <XmlElement("ErrorMessage")> Public Property ErrorMessage As String = ""

End Class
