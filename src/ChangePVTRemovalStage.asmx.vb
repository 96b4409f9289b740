Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports torriZa.BO

'This is main class to Change PVT Removal Stage
<System.Web.Services.WebService(Namespace:="http://www.enforcement.example/", Description:="Web service to update PVT Removal Stage")>
<System.Web.Services.WebServiceBinding(ConformsTo:=System.Web.Services.WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ChangePVTRemovalStage
    Inherits System.Web.Services.WebService

    'ChangePVTRemovalStage Function
    'It accepts ChangePVTRemovalStageRequestInfo class object who contains required information to Change PVT RemovalStage.
    'It returns ChangePVTRemovalStageResponseInfo class object which will tell whether an operation was successfull if not it will return errorCode and errorMessage.
    'You can handle errors by Error Code (use Error Code to display error message)
    <WebMethod(Description:="Web service used to move pvt removal stage to any other removal stage.")>
    Public Function ChangePVTRemovalStage(objRequest As ChangePVTRemovalStageRequestInfo) As ChangePVTRemovalStageResponseInfo
        Dim Response As New ChangePVTRemovalStageResponseInfo
        Dim bo As New torriZa.BO.BO_Ticket
        With bo
            .changePVTRemovalStageRequest = objRequest
            Try
                .ChangePVTRemovalStage()
                Response.ErrorCode = bo.changePVTRemovalStageResponse.ErrorCode
                Response.ErrorMessage = bo.changePVTRemovalStageResponse.ErrorMessage
            Catch ex As Exception
                Response.ErrorCode = CStr(Err.Number)
                Response.ErrorMessage = ex.Message ' This may not be a centrally Logged
            End Try
        End With
        bo.Dispose()
        bo = Nothing
        Return Response
    End Function
End Class
