Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.DAL
Imports torriZa.BO
Imports System.Web
Imports System.Xml.Serialization

''' <summary>
''' SOAP endpoint that runs the resubmit operation through a BO_Ticket and returns only its error
''' code and message.
''' </summary>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions for Resubmit To Licensing Authority Operation on a Ticket.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ResubmitToLicensingAuthority
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Resubmit To Licensing Authority operation. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Function ResubmitToLicensingAuthority(ByVal objRequest As ResubmitToLicensingAuthorityRequestInfo) As ResubmitToLicensingAuthorityResponseInfo
        Dim objResubmitToLicensingAuthorityResponseInfo As New ResubmitToLicensingAuthorityResponseInfo
        Dim ObjBO_Ticket As New BO_Ticket
        With ObjBO_Ticket
            ' The request goes in unchanged. A missing body leaves it Nothing, and whatever
            ' BO_Ticket does with that decides the outcome.
            .ResubmitToLicensingAuthorityRequestInfo = objRequest
            Try
                .ResubmitToLicensingAuthority()
                ' The copy stays inside the Try, so an exception while reading BO_Ticket's
                ' response is also caught.
                objResubmitToLicensingAuthorityResponseInfo.ErrorCode = ObjBO_Ticket.ResubmitToLicensingAuthorityResponseInfo.ErrorCode
                objResubmitToLicensingAuthorityResponseInfo.ErrorMessage = ObjBO_Ticket.ResubmitToLicensingAuthorityResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The runtime's error number for the exception is written as text.
                objResubmitToLicensingAuthorityResponseInfo.ErrorCode = Err.Number
                objResubmitToLicensingAuthorityResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ObjBO_Ticket = Nothing
        Return objResubmitToLicensingAuthorityResponseInfo
    End Function

End Class
