' Exposes a SOAP operation that passes a rejection-letter request for an informal representation
' to the ticket business object. Here the business object sits inside a Using block, so it is
' disposed once the call finishes. The error code and message are copied out of it before
' disposal, and exceptions from the operation are turned into those same fields.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services.WebService
Imports System.Web.Services.WebServiceBinding

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<WebService(Namespace:="http://www.enforcement.example/",
Description:="This web service contains the functions to perform the Notice Of Rejection Letter Out Informal Representation action.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class NoticeOfRejectionLetterOutInformalRepTMA2004
    Inherits WebService
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Notice Of Rejection Letter Out Informal Representationaction. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function NoticeOfrejectionLetterOutInformalRepresentation(ByVal objRequest As NoticeOfRejectionLetterOutInformalRepresentationRequestInfo) As NoticeOfRejectionLetterOutInformalRepresentationResponseInfo
        Dim objResponse As New NoticeOfRejectionLetterOutInformalRepresentationResponseInfo
        ' Using calls Dispose at End Using even when the Try block has caught an exception. An
        ' exception raised by Dispose itself falls outside the Try and is not caught here.
        Using objBO As New torriZa.BO.BO_Ticket
            With objBO
                .NoticeOfrejectionLetterOutInformalRepresentationRequestInfo = objRequest
                Try
                    .NoticeOfrejectionLetterOutInformalRepresentation()
                    objResponse.ErrorCode = .NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorCode
                    objResponse.ErrorMessage = .NoticeOfrejectionLetterOutInformalRepresentationResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' Err.Number becomes decimal text, for example 13 becomes "13", and ex.Message
                    ' supplies the description.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        ' Returned after disposal. The response is a separate object that only holds strings
        ' copied from the business object.
        Return objResponse
    End Function

End Class
