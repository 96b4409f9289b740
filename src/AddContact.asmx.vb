Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO
Imports System.ComponentModel
Imports System.Xml.Serialization

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://www.parking-services.example/", Description:="This web service contains the function to Add Contacts  to selected PCN.")>
Public Class AddContact
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' The 'dw()' WebMethod declared Microsoft.VisualBasic.CompilerServices.DesignerGenerated
    ''' </summary>
    ''' <param name="objRequest"></param>
    ''' <returns>
    ''' reurn instance of class AddContactResponseInfo
    ''' </returns>
    <WebMethod(Description:="Web service used to Add Contacts for the PCN selected , that Receives RequestInfo class object who contains required information to Add Contacts,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function dw(ByVal objRequest As AddContactRequestInfo) As AddContactResponseInfo

        Dim objResponse As New AddContactResponseInfo '' Declaration of class object to hold Response parameters to be send back to API

        Dim objTicket As New BO_Ticket '' Declaration of class object

        With objTicket
            '' 1. Calling BO function to perform Add Contact Action.
            .AddContactRequestInfo = objRequest
            ' Exceptions from AddContact or from reading its response are returned as ErrorCode
            ' and ErrorMessage rather than raised to the caller.
            Try
                .AddContact()
                '' If function successful then below code will add response parameters to response info object
                ''     1) ErrorCode    : It holds the Error code (indicate status of function).
                ''     2) ErrorMessage : it holds the error message similar to error code.
                objResponse.ErrorCode = objTicket.AddContactResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.AddContactResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Err is the Visual Basic error object, set from the caught exception, and its
                ' number is converted to text.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With

        ' This only clears the local reference. BO_Ticket is not disposed here.
        objTicket = Nothing

        '' Return the object
        Return objResponse


    End Function

End Class

'' <summary>
'' The 'AddContactResponseInfo' class is used to get information of Add Contact after processing and which returns back the API .
'' </summary>
<XmlRoot("AddContactResponseInfo")>
Public Class AddContactResponseInfo

    ''' <summary>
    ''' The empty-string defaults mean a new response never carries Nothing before it is filled.
    ''' </summary>
    <XmlElement("ErrorCode")> Public Property ErrorCode() As String = ""
    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String = ""

End Class
