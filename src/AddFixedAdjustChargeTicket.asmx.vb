Imports System.Web.Services
Imports System.ComponentModel
Imports torriZa.BO

''' <summary>
''' The namespace URI qualifies every element in this service's SOAP messages, so clients must send
''' it exactly as written, and the binding declares WS-I Basic Profile 1.1 conformance for the
''' generated description.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to add the Audio File for selected ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AddFixedAdjustChargeTicket
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Hands the request to BO_Ticket and returns a new response object. Any exception is turned
    ''' into ErrorCode and ErrorMessage values, so the caller never gets a SOAP fault from this
    ''' method.
    ''' </summary>
    <WebMethod(Description:="Add Fixed Adjust Charge  Web service method for selected ticket , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function AddFixedAdjustChargeTicket(ByVal objRequest As AddFixedAdjustChargeTicketRequestInfo) As AddFixedAdjustChargeTicketResponseInfo

        Dim objResponseInfo As New AddFixedAdjustChargeTicketResponseInfo
        ' A new BO_Ticket is created for each call, so no ticket state is shared between requests.
        Dim objTicket As New BO_Ticket

        With objTicket
            ' This assignment must come before the business call, because that call takes no
            ' arguments and this property is the only request data passed to it.
            .AddFixedAdjustChargeTicketRequestInfo = objRequest
            Try

                ' Call the AddFixedAdjustChargeTicket method
                .AddFixedAdjustChargeTicket()

                ' Copy the response of AddFixedAdjustChargeTicket
                objResponseInfo.ErrorCode = objTicket.AddFixedAdjustChargeTicketResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objTicket.AddFixedAdjustChargeTicketResponseInfo.ErrorMessage


            Catch ex As Exception
                ' Err.Number is an Integer and is stored here in its string form. The exception's
                ' text goes back to the caller in place of a SOAP fault.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With

        ' Either path returns an object whose two fields hold whatever the ticket's response held,
        ' or the exception details.
        Return objResponseInfo

    End Function


End Class
