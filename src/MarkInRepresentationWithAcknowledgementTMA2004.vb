Imports System.Web.Services
Imports torriZa.BO
Imports System.Web.Services.Protocols
Imports System
Imports System.Web

<WebService(Namespace:="http://www.parkingenforcement.example/", Description:="This web service contains the functions for Mark in Representation With Acknowledgement TMA 2004 operation.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkInRepresentationWithAcknowledgementTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Hands the request to a ticket business object, runs the representation operation and relays
    ''' the code and message from that object's response. Any exception escaping the call becomes a
    ''' code and message as well, so the caller always receives a response object.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to mark in representation With Acknowledgement TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkInRepresentationWithAcknowledgementTMA2004(objRequest As MarkInRepresentationWithAcknowledgementTMA2004RequestInfo) As MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo
        Dim objResponseInfo As New MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo
        Dim objTicketTMA2004 As New torriZa.BO.BO_TicketTMA2004
        With objTicketTMA2004
            ' The operation is called without arguments, so the request reaches it only through
            ' this property. The property must therefore be set before the call.
            .MarkInRepresentationWithAcknowledgementTMA2004RequestInfo = objRequest
            Try
                .MarkInRepresentationWithAcknowledgementTMA2004()
                objResponseInfo.ErrorCode = objTicketTMA2004.MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objTicketTMA2004.MarkInRepresentationWithAcknowledgementTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' VB fills Err from the caught exception, so this code is a runtime error number
                ' stored as text rather than one the operation chose.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objTicketTMA2004 = Nothing
        MarkInRepresentationWithAcknowledgementTMA2004 = objResponseInfo
    End Function

End Class
