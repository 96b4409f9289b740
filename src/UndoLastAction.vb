Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel


<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Undo Last Action For any object type passed.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class UndoLastAction
    Inherits System.Web.Services.WebService

#Region "Undo Last Action functions"
    <WebMethod(Description:="Web service used to Undo Last Operation performed for any object type passed , that Receives RequestInfo class object who contains required information to add notes,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function UndoLastAction(ByVal objRequest As UndoLastActionRequestInfo) As UndoLastActionResponseInfo
        ' Created up front so both the success path and the exception path return this same
        ' object.
        Dim objUndoLastActionResponseInfo As New UndoLastActionResponseInfo()
        Dim objBOObject As New torriZa.BO.BO_Object()
        With objBOObject
            ' VB identifiers are case-insensitive, so this lowercase spelling binds to the
            ' business object's member however its declaration is cased; the assignment sits
            ' outside the Try, so its exceptions escape as a SOAP fault.
            .undoLastActionRequestInfo = objRequest
            Try
                .UndoLastAction()
                ' On success the caller receives exactly the code and message the business object
                ' left in its own response.
                objUndoLastActionResponseInfo.ErrorCode = objBOObject.undoLastActionResponseInfo.ErrorCode
                objUndoLastActionResponseInfo.ErrorMessage = objBOObject.undoLastActionResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Inside this Catch, Err holds the caught exception; its integer Number becomes
                ' text in ErrorCode and ex.Message carries the text.
                objUndoLastActionResponseInfo.ErrorCode = Err.Number
                objUndoLastActionResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objBOObject = Nothing
        Return objUndoLastActionResponseInfo
    End Function
#End Region

End Class
