Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Exposes one SOAP operation that records a Stat Dec rejection on a ticket under TMA 2004. It
''' hands the request to a new BO_TicketTMA2004, runs MarkStatDecRejectedTMA2004, and copies that
''' object's error code and message into the response. An exception thrown by the action becomes an
''' error code and message in the response instead of a SOAP fault.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Web.Services.WebService(Namespace:="http://www.parkingservice.example/", Description:="This web service contains the functions for Mark Stat Dec Rejected TMA 2004 operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class MarkStatDecRejectedTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Dec Rejected TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkStatDecRejected(ByVal objRequest As MarkStatDecRejectedTMA2004RequestInfo) As MarkStatDecRejectedTMA2004ResponseInfo
        Dim objResponse As New MarkStatDecRejectedTMA2004ResponseInfo()
        Dim objBO_TicketTMA2004 As New BO_TicketTMA2004

        With objBO_TicketTMA2004
            ' The business object's input property is named MarkStatDecRejectedRequestTMA2004Info,
            ' with a different word order from its response property.
            .MarkStatDecRejectedRequestTMA2004Info = objRequest

            Try
                .MarkStatDecRejectedTMA2004()
                objResponse.ErrorCode = objBO_TicketTMA2004.MarkStatDecRejectedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_TicketTMA2004.MarkStatDecRejectedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is taken from the caught exception and stored as a string.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO_TicketTMA2004 = Nothing
        Return objResponse
    End Function
End Class
