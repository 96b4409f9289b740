Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO


''' <summary>
''' ASMX service with a single web method, cp, which hands a finish-state request to BO_Ticket and
''' reports the outcome.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform Finish State Action.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class FinishState
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Because this property is named Err, an unqualified Err inside this class refers to it rather
    ''' than to the VB runtime error object. That is why cp writes Information.Err.
    ''' </summary>
    Public Property Err() As Object

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform Finish State Action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function cp(ByVal objRequest As FinishStateRequestInfo) As FinishStateResponseInfo
        ' The request is assigned to the ticket before FinishState runs, and the result is read
        ' back from the ticket's FinishStateResponseInfo. Any exception is turned into an error
        ' code and message instead of propagating to the caller.
        Dim objResponse As New FinishStateResponseInfo()
        Dim objTicket As New torriZa.BO.BO_Ticket()

        With objTicket
            .FinishStateRequestInfo = objRequest
            Try
                .FinishState()
                objResponse.ErrorCode = objTicket.FinishStateResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.FinishStateResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is filled from the caught exception and converted to text to fit the
                ' String ErrorCode.
                objResponse.ErrorCode = Information.Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objTicket = Nothing
        Return objResponse
    End Function

End Class
