Imports System.Web.Services
Imports System.ComponentModel
Imports torriZa.BL
Imports torriZa.Common
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the functions for Confirming Warrant Request operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class WarrantRequestConfirmed
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Runs the warrant confirmation on BO_Ticket. When xmlParams is present, it then applies extra
    ''' field updates and may extend the message with their errors.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Confirming Warrant Request  for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function WarrantRequestConfirmed(ByVal objRequest As WarrantRequestConfirmedRequestInfo) As WarrantRequestConfirmedResponseInfo
        Dim objResponseInfo As New WarrantRequestConfirmedResponseInfo
        ' Using disposes the ticket on exit, after success or after a caught exception.
        Using objTicket As New BO_Ticket
        With objTicket
            ' Set before the call, because WarrantRequestConfirmed takes no arguments.
            .WarrantRequestConfirmedRequestInfo = objRequest
            Try
                .WarrantRequestConfirmed()
                objResponseInfo.ErrorCode = objTicket.WarrantRequestConfirmedResponseInfo.ErrorCode
                ' These copied values are the base message that the field-update step below may
                ' extend.
                objResponseInfo.ErrorMessage = objTicket.WarrantRequestConfirmedResponseInfo.ErrorMessage

                'parse the XML string objRequest.xmlParams
                If Not IsNothing(objRequest.xmlParams) AndAlso objRequest.xmlParams <> String.Empty Then
                    ' A non-empty result that does not start with "<br/>" is reported as a
                    ' field-update error.
                    Dim strReturn As String
                    ' The parser object is disposed as soon as the parse returns.
                    Using objConfigurableBulk As New BO_ConfigurableBulk
                        strReturn = objConfigurableBulk.parseXMLAndUpdateFields(objRequest.xmlParams)
                    End Using
                    ' In VB, = and <> treat Nothing as equal to String.Empty, so a Nothing result
                    ' is skipped just like an empty one.
                    If strReturn <> String.Empty Then
                        ' A result starting with "<br/>" is dropped entirely and leaves the
                        ' ticket's message unchanged.
                        If Not strReturn.StartsWith("<br/>") Then
                            ' For example, a ticket message "Done" and a parse result "bad value"
                            ' produce "Done,<br/>but some field updation from page to database was
                            ' failed.Error:bad value". ErrorCode stays as the ticket set it.
                            objResponseInfo.ErrorMessage = String.Format("{0},<br/>but some field updation from page to database was failed.Error:{1}", objResponseInfo.ErrorMessage, strReturn)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' If parsing throws after WarrantRequestConfirmed has already returned, this
                ' overwrites the ticket's code and message. The caller then sees a failure even
                ' though the confirmation step finished.
                objResponseInfo.ErrorCode = Err.Number
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        End Using
        ' The result is returned after both disposable objects have been released.
        Return objResponseInfo
    End Function
End Class
