Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO

''' <summary>
''' ASMX service with one web method, co, which hands a MarkStatDecRejected request to BO_Ticket and
''' reports the outcome.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions for Mark Stat Dec Rejected operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkStatDecRejected
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Dec Rejected for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function co(ByVal objRequest As MarkStatDecRejectedRequestInfo) As MarkStatDecRejectedResponseInfo
        Dim objResponse As New MarkStatDecRejectedResponseInfo()
        Dim objTicket As New torriZa.BO.BO_Ticket()

        With objTicket
            .MarkStatDecRejectedRequestInfo = objRequest
            Try
                .MarkStatDecRejected()
                objResponse.ErrorCode = objTicket.MarkStatDecRejectedResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.MarkStatDecRejectedResponseInfo.ErrorMessage
            Catch ex As Exception
                ' No member named Err exists in this class, so plain Err reaches the VB runtime
                ' error object, which is filled from the caught exception. Its number is converted
                ' to text for ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objTicket = Nothing
        Return objResponse
    End Function
End Class
