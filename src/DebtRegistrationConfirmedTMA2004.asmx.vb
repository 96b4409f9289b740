Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

''' <summary>
''' This web service contains the functions for Debt Registration Confirmed TMA 2004 operation.
''' </summary>
<WebService(Namespace:="http://www.ticketsystem.example/", Description:="This web service contains the functions for Debt Registration Confirmed TMA 2004 operation.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class DebtRegistrationConfirmedTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object which contains required information for Debt Registration Confirmed TMA 2004 
    ''' for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, 
    ''' if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    ''' <returns>ResponseInfo object with status of an operation and information</returns>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Debt Registration Confirmed TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function DebtRegistrationConfirmedTMA2004(ByVal objRequest As DebtRegistrationConfirmedTMA2004RequestInfo) As DebtRegistrationConfirmedTMA2004ResponseInfo

        ' As with the other ticket services, failures come back in the response object, not as
        ' SOAP faults.
        Dim objResponse As New DebtRegistrationConfirmedTMA2004ResponseInfo
        Dim objBOTicket As New BO_TicketTMA2004()

        With objBOTicket
            .DebtRegistrationConfirmedTMA2004RequestInfo = objRequest
            Try
                .DebtRegistrationConfirmedTMA2004()
                objResponse.ErrorCode = objBOTicket.DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOTicket.DebtRegistrationConfirmedTMA2004ResponseInfo.ErrorMessage
                ' The extra field updates run only when the action returns without throwing and
                ' xmlParams is not empty. They run whatever ErrorCode the action set.
                If Not IsNothing(objRequest.xmlParams) AndAlso objRequest.xmlParams <> String.Empty Then
                    Dim result As String
                    ' Using disposes the bulk helper even when parsing throws.
                    Using objConfigBo = New BO_ConfigurableBulk()
                        result = objConfigBo.parseXMLAndUpdateFields(objRequest.xmlParams)
                    End Using
                    ' An empty result, or one starting with "<br/>", leaves the action's message
                    ' unchanged. For example, a message "Done" with result "bad field" becomes
                    ' "Done,<br/>but some field updation from page to database was
                    ' failed.Error:bad field".
                    If result <> String.Empty AndAlso Not result.StartsWith("<br/>") Then
                        objResponse.ErrorMessage = String.Format("{0},<br/>but some field updation from page to database was failed.Error:{1}", objResponse.ErrorMessage, result)
                    End If
                End If
            Catch ex As Exception
                ' An exception from either the action or the field update replaces the whole
                ' response, including any code the action had already set.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBOTicket = Nothing
        Return objResponse

    End Function
End Class
