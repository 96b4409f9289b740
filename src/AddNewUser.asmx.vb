Imports System.Data.SqlClient
Imports System
Imports torriZa.BO
Imports System.Web.Services
Imports System.Xml.Serialization

''' <summary>
''' Wraps BO_Attendant's AddNewUser as a SOAP operation: the request is handed to the business
''' object, the call runs, and its reported code and message, or the caught exception's number and
''' message, are copied into the response.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to add new Ticket.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AddNewUser
    Inherits System.Web.Services.WebService


    <WebMethod(Description:="AddNewUser Web service method to Add New User details.")> _
    Public Function AddNewUser(ByVal objRequest As AddNewUserRequestInfo) As AddNewUserResponseInfo

        Dim objResponse As New AddNewUserResponseInfo

        Dim objBOAttendant As New BO_Attendant

        With objBOAttendant
            ' Set before the argumentless call and outside the Try, so a failure here surfaces as
            ' a SOAP fault rather than as an error code.
            .AddNewUserRequestInfo = objRequest
            Try
                .AddNewUser()
                objResponse.ErrorCode = objBOAttendant.AddNewUserResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOAttendant.AddNewUserResponseInfo.ErrorMessage

            Catch ex As Exception
                objResponse.ErrorCode = Err.Number()

                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBOAttendant = Nothing

        Return objResponse
    End Function

End Class
