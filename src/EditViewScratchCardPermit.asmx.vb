' Exposes one SOAP web method that passes a scratch card permit edit request to BO_Permit and
' returns the BO's result. The request is set on the BO, the BO method runs, and the BO's own
' response object is handed back. An exception from the call instead fills ErrorCode and
' ErrorMessage on the locally created response.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Web.HttpContext
Imports System.Math
Imports System.Web.Script.Services
Imports torriZa.BO

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://tickets.example/", description:="This web service contains the function to edit existing Scratch Card Sales Permit.")> _
Public Class EditViewScratchCardPermit
    Inherits System.Web.Services.WebService

    <WebMethod(description:="Receives RequestInfo class object who contains all values need to edit existing Scratch Card sales Permit,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function ds(ByVal objRequest As EditViewScratchCardPermitRequestInfo) As EditViewScratchCardPermitResponseInfo
        ' Instantiate ResponseInfo class object
        Dim objResponse As New EditViewScratchCardPermitResponseInfo()
        ' Instantiate Permit Layer class
        Dim objBOPermit As New torriZa.BO.BO_Permit()

        With objBOPermit
            ' Set EditViewScratchCardPermitRequestInfo
            .EditViewScratchCardPermitRequestInfo = objRequest
            Try
                ' Call EditViewScratchCardPermit method in BO
                .EditViewScratchCardPermit()
                ' The local response is replaced with the BO's object itself, so whatever the BO
                ' placed there, including Nothing, is what the caller receives. The object created
                ' above is used only when the call throws.
                objResponse = objBOPermit.EditViewScratchCardPermitResponseInfo
            Catch ex As Exception
                ' Err.Number is an Integer taken from the caught exception and is stored here as
                ' its text.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With

        ' This drops only the local reference; on success, objResponse still refers to the BO's
        ' response object.
        objBOPermit = Nothing
        Return objResponse
    End Function


End Class
