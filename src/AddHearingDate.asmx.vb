Imports Microsoft.VisualBasic
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' - ADD HEARING DATE OPERATION.
''' - INHERITS FROM WEB SERVICE CLASS.
''' </summary>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1),
 WebServiceAttribute(Namespace:="http://hearing-service.example/",
                      Description:="This web service contains the functions for Add Hearing Date operation operation."),
 Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class AddHearingDate
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' - ADD HEARING DATE OPERATION
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Add Hearing Date operation for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function AddHearingDate(ByVal objRequest As AddHearingDateRequestInfo) As AddHearingDateResponseInfo
        ' The response starts with ErrorCode and ErrorMessage unset. Only the assignments below
        ' fill them, and they take them either from the business object's result or from the
        ' caught exception.
        Dim objResponse As New AddHearingDateResponseInfo
        ' The business object takes the request and returns its result through its
        ' AddHearingDateRequestInfo and AddHearingDateResponseInfo properties, so the request must
        ' be assigned before AddHearingDate is called.
        Dim objBO_Ticket As New torriZa.BO.BO_Ticket
        With objBO_Ticket
            .AddHearingDateRequestInfo = objRequest
            Try
                .AddHearingDate()
                ' Only the two error fields are copied into a new response, so the caller never
                ' gets the business object's own response object. If that object is left as
                ' Nothing, this read throws and the Catch below reports it.
                objResponse.ErrorCode = objBO_Ticket.AddHearingDateResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_Ticket.AddHearingDateResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Any exception from the business call or the copy ends here, so the method still
                ' returns a response instead of a fault. CStr turns the VB error number into text
                ' because ErrorCode is a string.
                objResponse.ErrorCode = CStr(Err.Number)
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Ticket = Nothing
        Return objResponse
    End Function

End Class
