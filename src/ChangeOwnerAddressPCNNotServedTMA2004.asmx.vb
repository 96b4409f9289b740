' Exposes a SOAP web method that records a change of owner name and address for a ticket whose
' notice was not served. The method passes the caller's request object straight to the business
' object torriZa.BO.BO_TicketTMA2004 and runs its operation. It then copies that object's error
' code and message into a fresh response. Exceptions thrown by the operation, or while reading its
' result, come back to the caller as a response carrying Err.Number and the exception text instead
' of a SOAP fault.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.parkingservice.example/", Description:="This web service contains the function to Perform Change Owner Address PCN Not Served TMA 2004.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ChangeOwnerAddressPCNNotServedTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Web service used to Change Owner Address PCN  Not Served for the PCN selected , that Receives RequestInfo class object who contains required information to ChangeOwnerAddressPCNNotServed,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function ChangeOwnerAddressPCNNotServedTMA2004(objRequest As ChangeOwnerAddressPCNNotServedTMA2004RequestInfo) As ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo
        Dim objResponse As New ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo
        With New torriZa.BO.BO_TicketTMA2004
            .ChangeOwnerAddressPCNNotServedTMA2004RequestInfo = objRequest
            Try
                .ChangeOwnerAddressPCNNotServedTMA2004()
                ' The business object reports its outcome through its own response object, which
                ' is read only after the call returns, so the outcome must be set by then.
                objResponse.ErrorCode = .ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = .ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is an integer and is stored as text in the string ErrorCode, so a
                ' caught exception gives a numeric code such as "5".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function


End Class
