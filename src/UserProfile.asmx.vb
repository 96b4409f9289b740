' Exposes one SOAP web method that hands a user profile request to BO_Attendant, runs its
' UserProfile method and returns that object's error code and message. Any exception from the call
' is reported through the same two fields.
Imports torriZa.BO
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.WebService
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' WebService for the Web Service UserProfile.asmx
''' Contains the function for User Profile 
''' </summary>
''' <remarks></remarks>

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to add User Profiel Detail.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class UserProfile
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="User Profile Web service method  for User Profile   , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function cx(ByVal objRequest As UserProfileRequestInfo) As UserProfileResponseInfo
        Dim objResponse As New UserProfileResponseInfo
        Dim objUserProfile As New BO_Attendant
        With objUserProfile
            ' Attached before the call that reads it. Because it is outside the Try, a failure
            ' here is not turned into an error response.
            .UserProfileRequestInfo = objRequest
            Try
                .UserProfile()
                objResponse.ErrorCode = objUserProfile.UserProfileResponseInfo.ErrorCode
                objResponse.ErrorMessage = objUserProfile.UserProfileResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Records the Visual Basic error number derived from the caught exception.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objUserProfile = Nothing
        ' Assigning to the function name sets the return value.
        cx = objResponse
    End Function

End Class
