Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Web.Script.Services
Imports System.Xml.Serialization
Imports torriZa.BO
Imports torriZa.DS


''' <summary>
''' This web service contains the functions to Configurable Clamp Removal Action.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Configurable Clamp Removal Action.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ConfigurableClampRem
    Inherits System.Web.Services.WebService
#Region "Configurable Clamp Removal"
    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to Configurable Mark. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    ''' <param name="objRequest">Receives RequestInfo class object which contains required information to perform the Clamp Removal. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.</param>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Configurable Mark. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function ConfigurableClampRem(ByVal objRequest As ConfigurableClampRemRequestInfo) As ConfigurableClampRemResponseInfo

        Dim objResponse As New ConfigurableClampRemResponseInfo
        Dim objticket As New BO_Ticket
        With objticket
            .configurableClampRemRequestInfo = objRequest
            Try
                .ConfigurableClampRem()
                objResponse.ErrorCode = objticket.configurableClampRemResponseInfo.ErrorCode
                objResponse.ErrorMessage = objticket.configurableClampRemResponseInfo.ErrorMessage
            Catch ex As Exception
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With
        objticket = Nothing

        Return objResponse
    End Function
#End Region
End Class
