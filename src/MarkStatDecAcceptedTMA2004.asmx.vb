' Exposes one SOAP operation that assigns the caller's MarkStatDecAcceptedTMA2004RequestInfo to
' the BO_TicketTMA2004 business object, runs its MarkStatDecAcceptedTMA2004 method and returns
' that object's error code and message. Exceptions are caught and returned as a code and message
' instead of a SOAP fault.
Imports System.Web.Services
Imports System.Xml.Serialization
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://www.parkingservices.example/", Description:="This web service contains the functions for Mark Stat Dec Accepted TMA 2004 operation.")>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class MarkStatDecAcceptedTMA2004
    Inherits WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Dec Accepted TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function MarkStatDecAcceptedTMA2004(ByVal objRequest As MarkStatDecAcceptedTMA2004RequestInfo) As MarkStatDecAcceptedTMA2004ResponseInfo

        Dim objResponseInfo As New MarkStatDecAcceptedTMA2004ResponseInfo
        Dim objBOTicket As New BO_TicketTMA2004

        With objBOTicket
            .MarkStatDecAcceptedRequestTMA2004Info = objRequest
            Try
                .MarkStatDecAcceptedTMA2004()
                objResponseInfo.ErrorCode = .MarkStatDecAcceptedTMA2004ResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = .MarkStatDecAcceptedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Visual Basic fills Err from the caught exception; its Integer Number is
                ' converted to the string ErrorCode.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With

        ' Only drops the local reference; the returned response does not depend on the business
        ' object.
        objBOTicket = Nothing

        Return objResponseInfo
    End Function


End Class
