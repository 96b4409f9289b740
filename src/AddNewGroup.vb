Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to add the new Group.")> _
Public Class AddNewGroup
    Inherits System.Web.Services.WebService

#Region "Add new Group functions"
    <WebMethod(Description:="AddNewGroup  Web service method to add  new Group  , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function AddNewGroup(ByVal objRequest As AddNewGroupRequestInfo) As AddNewGroupResponseInfo
        Dim objAddNewGroupResponseInfo As New AddNewGroupResponseInfo()
        Dim objBOGroup As New torriZa.BO.BO_Group()
        With objBOGroup
            ' The request goes to the business object before the Try, so an exception thrown by
            ' this assignment is not caught here and leaves the web method as a SOAP fault instead
            ' of an error response.
            .AddNewGroupRequestInfo = objRequest
            Try
                .AddNewGroup()
                ' On success both values are copied from the business object's own response, so
                ' the caller sees exactly what that object set after AddNewGroup ran.
                objAddNewGroupResponseInfo.ErrorCode = objBOGroup.AddNewGroupResponseInfo.ErrorCode
                objAddNewGroupResponseInfo.ErrorMessage = objBOGroup.AddNewGroupResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Inside a Catch the VB Err object describes the caught exception; its integer
                ' Number is converted to decimal text for the string ErrorCode.
                objAddNewGroupResponseInfo.ErrorCode = Err.Number
                objAddNewGroupResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ' This only drops the local reference; nothing is disposed here.
        objBOGroup = Nothing
        Return objAddNewGroupResponseInfo
    End Function
#End Region

End Class
