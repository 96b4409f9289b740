Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

''' <summary>
''' This web service contains the functions to perform the Notice of Acceptance Letter Out TMA 2004 action.
''' </summary>
<WebService(Namespace:="http://www.ticketsystem.example/", Description:="This web service contains the functions to perform the Notice of Acceptance Letter Out TMA 2004 action.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class NoticeOfAcceptanceLetterOutTMA2004
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to perform the Letter Out action. In return it will return 
    ''' ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode 
    ''' and ErrorMessage.
    ''' </summary>
    ''' <param name="objRequest">Request object</param>
    ''' <returns>ResponseInfo object with status of an operation and information</returns>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function NoticeOfAcceptanceLetterOutTMA2004(ByVal objRequest As NoticeOfAcceptanceLetterOutTMA2004RequestInfo) As NoticeOfAcceptanceLetterOutTMA2004ResponseInfo

        ' A response is always returned. Failures are reported through ErrorCode and ErrorMessage
        ' rather than as SOAP faults.
        Dim objResponse As New NoticeOfAcceptanceLetterOutTMA2004ResponseInfo
        ' Using disposes the business object even when the action throws.
        Using objBOTicket As New BO_TicketTMA2004()
            With objBOTicket
                .NoticeOfAcceptanceLetterOutTMA2004RequestInfo = objRequest
                Try
                    .NoticeOfAcceptanceLetterOutTMA2004()
                    ' Codes set by the business object, including its own failure codes, are
                    ' passed through unchanged.
                    objResponse.ErrorCode = objBOTicket.NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objBOTicket.NoticeOfAcceptanceLetterOutTMA2004ResponseInfo.ErrorMessage

                Catch ex As Exception
                    ' An exception that escapes the business object is reported with the Visual
                    ' Basic error number of that exception, not a business code.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        Return objResponse

    End Function
End Class
