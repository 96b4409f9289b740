Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions for Mark Stat Dec OOT Rejected operation.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class MarkStatDecOOTRejected : Inherits WebService

#Region "Mark Stat Dec OOT Rejected functions"
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Dec OOT Rejected for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function MarkStatDecOOTRejected(objRequest As MarkStatDecOOTRejectedRequestInfo) As MarkStatDecOOTRejectedResponseInfo
        ' Created first so one object can be returned from both the success path and the exception
        ' path.
        Dim objMarkStatDecOOTRejectedResponseInfo As New MarkStatDecOOTRejectedResponseInfo()
        Dim objBOTicket As New torriZa.BO.BO_Ticket()
        With objBOTicket
            ' This assignment sits outside the Try, so an exception it raises is not turned into
            ' ErrorCode and ErrorMessage but escapes the web method as a SOAP fault.
            .MarkStatDecOOTRejectedRequestInfo = objRequest
            Try
                .MarkStatDecOOTRejected()
                ' The reported outcome is whatever the ticket business object left in its own
                ' response after MarkStatDecOOTRejected returned.
                objMarkStatDecOOTRejectedResponseInfo.ErrorCode = objBOTicket.MarkStatDecOOTRejectedResponseInfo.ErrorCode
                objMarkStatDecOOTRejectedResponseInfo.ErrorMessage = objBOTicket.MarkStatDecOOTRejectedResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err refers to the caught exception inside this Catch; its integer Number is
                ' stored as text, and ex.Message supplies the readable message.
                objMarkStatDecOOTRejectedResponseInfo.ErrorCode = Err.Number
                objMarkStatDecOOTRejectedResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBOTicket = Nothing
        Return objMarkStatDecOOTRejectedResponseInfo
    End Function
#End Region

End Class
