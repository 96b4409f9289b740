Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports torriZa.BO

'This is main class for PayScratchCardPermit web service
<System.Web.Services.WebService(Namespace:="http://www.enforcement.example/", Description:="This web service contains the functions to perform the Pay Scratch Card Permit action.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class PayScratchCardPermit
    Inherits System.Web.Services.WebService

    'PayScratchCardPermit Function
    'It accepts PayScratchCardPermitRequestInfo class object which contains required information to perform the PayScratchCardPermit action.
    'It returns PayScratchCardPermitResponseInfo class object
    'You can handle errors by Error Code (use Error Code to display error message)
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Pay Scratch Card Permit action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function PayScratchCardPermit(objRequest As PayScratchCardPermitRequestInfo) As PayScratchCardPermitResponseInfo
        Dim Response As New PayScratchCardPermitResponseInfo
        Using bo As New torriZa.BO.BO_PermitScratchCard
            With bo
                .PayScratchCardPermitRequestInfo = objRequest
                Try
                    .PayScratchCardPermit()
                    Response.ErrorCode = .PayScratchCardPermitResponseInfo.ErrorCode
                    Response.ErrorMessage = .PayScratchCardPermitResponseInfo.ErrorMessage
                Catch ex As Exception
                    Response.ErrorCode = CStr(Err.Number)
                    Response.ErrorMessage = ex.Message ' This may not be a centrally Logged
                End Try
            End With
        End Using
        Return Response
    End Function

End Class
