Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.DAL
Imports torriZa.BO
Imports System.Web
Imports System.Xml.Serialization
Imports System.Xml


''' <summary>
''' SOAP endpoint that hands the request to a BO_Map instance and reduces every outcome to an
''' ErrorCode/ErrorMessage pair, so a caller never receives a SOAP fault from the business call
''' itself.
''' </summary>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to add the text message to the db for logged in user.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class AddTextMessage
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="AddTextMessage Web service method to add text message for logged in user, that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Function AddTextMessage(ByVal objRequest As AddTextMessageRequestInfo) As AddTextMessageResponseInfo
        Dim ObjAddTextMessageResponseInfo As New AddTextMessageResponseInfo
        Dim objBO_Map As New BO_Map
        With objBO_Map
            ' The request is passed through unchanged. No field is checked here, so any validation
            ' of locale, attendant or text happens inside BO_Map.AddTextMessage or further down.
            .AddTextMessageRequestInfo = objRequest
            Try
                ' The call and both reads of the BO_Map response sit inside the Try. An exception
                ' thrown while reading that response also ends up in the Catch below, not only one
                ' thrown by AddTextMessage.
                .AddTextMessage()
                ObjAddTextMessageResponseInfo.ErrorCode = objBO_Map.AddTextMessageResponseInfo.ErrorCode
                ObjAddTextMessageResponseInfo.ErrorMessage = objBO_Map.AddTextMessageResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is filled by the VB runtime from the caught exception and is an
                ' Integer. It is stored as its decimal text because ErrorCode is a String.
                ObjAddTextMessageResponseInfo.ErrorCode = Err.Number
                ObjAddTextMessageResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ' Dropping the reference is harmless because both values were already copied into the
        ' object being returned.
        objBO_Map = Nothing
        Return ObjAddTextMessageResponseInfo
    End Function

End Class

''' <summary>
''' Both properties default to an empty string rather than Nothing, so XmlSerializer writes them as
''' empty elements instead of leaving them out when they were never set.
''' </summary>
<XmlRootAttribute("AddTextMessageResponseInfo")>
Public Class AddTextMessageResponseInfo
    <XmlElement("ErrorCode")>
    Public Property ErrorCode As String = ""
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage As String = ""
End Class

''' <summary>
''' The request type has element names equal to its property names. Integer and Boolean members fall
''' back to 0 and False when the client leaves them out.
''' </summary>
<XmlRootAttribute("AddTextMessageRequestInfo")>
Public Class AddTextMessageRequestInfo
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID As String
    <XmlElement("nvMessageSendTo")>
    Public Property nvMessageSendTo As String
    <XmlElement("intAttendantID")>
    Public Property intAttendantID As Integer
    <XmlElement("nvMessageType")>
    Public Property nvMessageType As String
    <XmlElement("bitDirection")>
    Public Property bitDirection As Boolean
    <XmlElement("nvFormat")>
    Public Property nvFormat As String
    <XmlElement("nvMessageText")>
    Public Property nvMessageText As String
End Class
