Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the functions to add event for selected Tickets for which report is generated.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class GenericReport
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Passes the report request to BO_Ticket.saveReportDetails and copies the resulting error
    ''' fields into a new response object.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to add events for selected tickets. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function saveReportDetails(ByVal objRequest As GenericReportRequestInfo) As GenericReportResponseInfo

        Dim objResponseInfo As New GenericReportResponseInfo

        ' Using disposes the ticket when the block exits, including after a caught exception. This
        ' requires BO_Ticket to implement IDisposable.
        Using objTicket As New BO_Ticket

            With objTicket
                ' Must be set before the call, because saveReportDetails is invoked without
                ' arguments.
                .GenericReportRequestInfo = objRequest

                Try

                    .saveReportDetails()

                    objResponseInfo.ErrorCode = objTicket.GenericReportResponseInfo.ErrorCode
                    objResponseInfo.ErrorMessage = objTicket.GenericReportResponseInfo.ErrorMessage

                Catch ex As Exception
                    ' Err.Number is an Integer and is stored as a string. The exception text
                    ' replaces a SOAP fault.
                    objResponseInfo.ErrorCode = Err.Number
                    objResponseInfo.ErrorMessage = ex.Message
                End Try

            End With

        End Using

        ' Only the copied strings leave the method. The ticket and its own response object have
        ' already been disposed by the Using block.
        Return objResponseInfo

    End Function

End Class
