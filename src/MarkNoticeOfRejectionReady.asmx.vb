Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO


<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to perform Mark notice of Rejection action on selected ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkNoticeOfRejectionReady
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Passes the request to BO_Ticket.MarkNoticeOfRejectionReady and copies the ticket's error
    ''' fields into a new response. Any exception is reported through those same two fields.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Mark notice of Rejection Ready,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
        Public Function MarkNoticeOfRejectionReady(ByVal objRequest As MarkNoticeOfRejectionReadyRequestInfo) As MarkNoticeOfRejectionReadyResponseInfo

        Dim objResponseInfo As New MarkNoticeOfRejectionReadyResponseInfo
        ' Created for each call, so no ticket state carries over between requests.
        Dim objTicket As New BO_Ticket

        With objTicket
            ' Must come before the business call, because that call reads no arguments and this
            ' property carries all of its input.
            .MarkNoticeOfRejectionReadyRequestInfo = objRequest
            Try

                ' Call the MarkNoticeOfRejectionReady method
                .MarkNoticeOfRejectionReady()

                ' Copy the response of MarkNoticeOfRejectionReady
                objResponseInfo.ErrorCode = objTicket.MarkNoticeOfRejectionReadyResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objTicket.MarkNoticeOfRejectionReadyResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Err.Number is an Integer and is stored as a string. ex.Message replaces any
                ' message the ticket might have set.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With

        ' The caller always receives a response object, never a SOAP fault raised from this
        ' method.
        Return objResponseInfo

    End Function

End Class
