Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols

<System.Web.Services.WebService(Namespace:="http://www.pcnservice.example/", _
Description:="This web service contains the function to Undo Payment to selected Payment for  PCN.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class UndoPrePaidCard
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Exceptions from the payment business call, or from reading its response, come back in
    ''' ErrorCode and ErrorMessage instead of being thrown to the SOAP caller.
    ''' </summary>
    <WebMethod(Description:="Web service used to Undo Payment  for the PCN selected , that Receives RequestInfo class object who contains required information to add notes,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function UndoPrePaidCard(ByVal objRequest As UndoPrePaidCardRequestInfo) As UndoPrePaidCardResponseInfo
        Dim objResponse As New UndoPrePaidCardResponseInfo()
        Dim objBO_Payment As New torriZa.BO.BO_Payment()
        With objBO_Payment
            ' The whole request object is handed to the payment business object through a
            ' property. The argumentless UndoPrePaidCard call below then runs.
            .UndoPrePaidCardRequestInfo = objRequest
            Try
                .UndoPrePaidCard()
                ' If the business object's response is Nothing, the resulting
                ' NullReferenceException is caught below, and its message is returned as
                ' ErrorMessage.
                objResponse.ErrorCode = objBO_Payment.UndoPrePaidCardResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO_Payment.UndoPrePaidCardResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number, set for the exception caught in this block, is implicitly converted
                ' to the String ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO_Payment = Nothing
        Return objResponse

    End Function

End Class
