' Exposes one ASMX web method that passes a Notice of Rejection Letter Out request to BO_Ticket
' and returns a response with the error code and message that the ticket object produced.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web

'===========================================================================================================
' This web service contains the functions(web method) to change create NOR LEtter OUT
'===========================================================================================================
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the Notice Of Rejection Letter Out action.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class NoticeOfRejectionLetterOut
    Inherits System.Web.Services.WebService

    ' =============================================================================================
    ' Function	 : NoticeOfRejectionLetterOut
    ' Purpose	 : This web method Add the Notice Of Rejection Letter Out
    ' Inputs	 : NoticeOfRejectionletterOutRequestInfo
    ' Returns	 : NoticeOfRejectionletterOutResponseInfo
    ' Dated    : 28 Jan 2020    
    ' ==============================================================================================
    <System.Web.Services.WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Notice Of Rejection Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function NoticeOfrejectionLetterOut(ByVal objRequest As NoticeOfRejectionletterOutRequestInfo) As NoticeOfRejectionletterOutResponseInfo

        ' Filled by either branch of the Try below and returned to the SOAP caller.
        Dim objNoticeOfrejectionLetterOutResponseInfo As New NoticeOfRejectionletterOutResponseInfo() ' Created response object

        ' Using disposes BO_Ticket when the method leaves this block, including after a caught
        ' exception.
        Using objTicket As New torriZa.BO.BO_Ticket

            With objTicket

                .NoticeOfRejectionLetterOutRequestInfo = objRequest
                Try

                    ' The order matters: the request is assigned first, then the action runs, and
                    ' only afterwards is the ticket's response read.
                    .NoticeOfRejectionLetterOut()

                    objNoticeOfrejectionLetterOutResponseInfo.ErrorCode = objTicket.NoticeOfRejectionletterOutResponseInfo.ErrorCode
                    objNoticeOfrejectionLetterOutResponseInfo.ErrorMessage = objTicket.NoticeOfRejectionletterOutResponseInfo.ErrorMessage

                Catch ex As Exception

                    ' Err.Number is the Visual Basic error number that the runtime derives from
                    ' the caught exception. It is stored as the error code, with the exception
                    ' text as the message.
                    objNoticeOfrejectionLetterOutResponseInfo.ErrorCode = Err.Number
                    objNoticeOfrejectionLetterOutResponseInfo.ErrorMessage = ex.Message

                End Try

            End With
        End Using

        Return objNoticeOfrejectionLetterOutResponseInfo

    End Function

End Class
