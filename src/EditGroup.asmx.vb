Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.DAL
Imports torriZa.BO
Imports System.Web
Imports System.Xml.Serialization
Imports System.Xml

''' <summary>
''' SOAP endpoint that passes the request to a BO_Group and returns only the code and message it
''' produces.
''' </summary>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Edit Group.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class EditGroup
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="EditGroup Web service method to Edit Group details.")>
    Function EditGroup(ByVal objRequest As EditGroupRequestInfo) As EditGroupResponseInfo
        Dim ObjEditGroupResponseInfo As New EditGroupResponseInfo
        ' The variable is named objBO_Map but holds a BO_Group. Only the call pattern matches the
        ' other services.
        Dim objBO_Map As New BO_Group
        With objBO_Map
            .EditGroupRequestInfo = objRequest
            Try
                .EditGroup()
                ObjEditGroupResponseInfo.ErrorCode = objBO_Map.EditGroupResponseInfo.ErrorCode
                ' Reading BO_Group's response stays inside the Try, so a failure there is also
                ' reported through the Catch.
                ObjEditGroupResponseInfo.ErrorMessage = objBO_Map.EditGroupResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is the runtime's error number for the caught exception, stored as
                ' text.
                ObjEditGroupResponseInfo.ErrorCode = Err.Number
                ObjEditGroupResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Map = Nothing
        Return ObjEditGroupResponseInfo
    End Function

End Class

''' <summary>
''' Missing intGroupID, intPasswordPolicy and intLoggedAttendantID elements arrive as 0.
''' strBitEnableValues is a Boolean despite its prefix, so the XML must carry true, false, 1 or 0.
''' </summary>
<XmlRootAttribute("EditGroupRequestInfo")>
Public Class EditGroupRequestInfo
    <XmlElement("nvLocalizationNames")>
    Public Property nvLocalizationNames As String
    <XmlElement("intGroupID")>
    Public Property intGroupID As Integer
    <XmlElement("ntxtGroupName")>
    Public Property ntxtGroupName As String
    <XmlElement("intPasswordPolicy")>
    Public Property intPasswordPolicy As Integer
    <XmlElement("strBitEnableValues")>
    Public Property strBitEnableValues As Boolean
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime As Date
    <XmlElement("ntxtstrOperation")>
    Public Property ntxtstrOperation As String
    <XmlElement("ntxtstrMenu")>
    Public Property ntxtstrMenu As String
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID As String
    <XmlElement("intLoggedAttendantID")>
    Public Property intLoggedAttendantID As Integer
End Class

''' <summary>
''' No defaults are set, so a field that is never assigned serializes as an absent element.
''' </summary>
<XmlRootAttribute("EditGroupResponseInfo")>
Public Class EditGroupResponseInfo
    <XmlElement("ErrorCode")>
    Public Property ErrorCode As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage As String
End Class
