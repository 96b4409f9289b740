Imports System.Web.Services
Imports torriZa.BO
Imports System.Web.Services.Protocols
Imports System
Imports System.Web

<WebService(Namespace:="http://www.parkingenforcement.example/", Description:="This web service contains the functions to add Witness.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class VehicleReleasedFromPound
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Runs the pound-release operation on a ticket business object and relays the code and message
    ''' from that object's response. Any exception escaping the call becomes a code and message, and
    ''' the business object is disposed on both paths.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for add Witness Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function VehicleReleasedFromPound(objRequest As VehicleReleasedFromPoundRequestInfo) As VehicleReleasedFromPoundResponseInfo
        Dim objResponseInfo As New VehicleReleasedFromPoundResponseInfo
        Dim objBO_Ticket As New torriZa.BO.BO_Ticket
        ' The operation takes no arguments, so the request must be set on this property before the
        ' call.
        objBO_Ticket.vehicleReleasedFromPoundRequestInfo = objRequest

        Try
            objBO_Ticket.VehicleReleasedFromPound()
            objResponseInfo.ErrorCode = objBO_Ticket.vehicleReleasedFromPoundResponseInfo.ErrorCode
            objResponseInfo.ErrorMessage = objBO_Ticket.vehicleReleasedFromPoundResponseInfo.ErrorMessage
        Catch ex As Exception
            objResponseInfo.ErrorCode = Err.Number
            objResponseInfo.ErrorMessage = ex.Message

        Finally
            ' Runs after both success and failure. The response values are already copied out
            ' before this point, so disposing cannot lose them.
            objBO_Ticket.Dispose()
        End Try

        objBO_Ticket = Nothing
        Return objResponseInfo

    End Function

End Class
