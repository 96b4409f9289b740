Imports System.Web.Services
Imports torriZa.BO
Imports System.Web.Services.Protocols
Imports System
Imports System.Web

<WebService(Namespace:="http://www.parkingenforcement.example/", Description:="This web service contains the functions for Mark Bailiff Instruction Ready TMA 2004.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkBailiffInstructionReadyTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Hands the request to a ticket business object, runs its operation and relays the code and
    ''' message from that object's own response. Exceptions that escape the call are turned into a
    ''' code and message too, so the caller gets a response object either way.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Mark Bailiff Instruction Ready TMA 2004 Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkBailiffInstructionReadyTMA2004(objRequest As MarkBailiffInstructionReadyTMA2004RequestInfo) As MarkBailiffInstructionReadyTMA2004ResponseInfo
        Dim objResponseInfo As New MarkBailiffInstructionReadyTMA2004ResponseInfo
        Dim objTicketTMA2004 As New torriZa.BO.BO_TicketTMA2004
        With objTicketTMA2004
            .MarkBailiffInstructionReadyTMA2004RequestInfo = objRequest
            Try
                .MarkBailiffInstructionReadyTMA2004()
                ' The response read here is filled by the business object's operation, so these
                ' values are what that operation itself reported.
                objResponseInfo.ErrorCode = objTicketTMA2004.MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objTicketTMA2004.MarkBailiffInstructionReadyTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' VB sets Err from the caught exception, so this code is a runtime error number
                ' stored as text, not a code produced by the operation.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objTicketTMA2004 = Nothing
        MarkBailiffInstructionReadyTMA2004 = objResponseInfo
    End Function

End Class
