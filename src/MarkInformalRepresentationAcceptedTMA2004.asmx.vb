Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols

<System.Web.Services.WebService(Namespace:="http://www.pcnservice.example/", _
Description:="This web service contains the functions for Mark Informal Representation Accepted TMA 2004 operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkInformalRepresentationAcceptedTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Exceptions from the business call, or from copying its response, are returned in ErrorCode
    ''' and ErrorMessage instead of as a SOAP fault. Only those steps sit inside the Try.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to mark In Representation TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkInformalRepresentationAcceptedTMA2004(ByVal objRequest As MarkInformalRepresentationAcceptedTMA2004RequestInfo) As MarkInformalRepresentationAcceptedTMA2004ResponseInfo
        Dim objResponse As New MarkInformalRepresentationAcceptedTMA2004ResponseInfo
        Dim objBO As New torriZa.BO.BO_TicketTMA2004()
        With objBO
            ' The request is handed over through a property, before the argumentless call below.
            .MarkInformalRepresentationAcceptedTMA2004RequestInfo = objRequest
            Try
                .MarkInformalRepresentationAcceptedTMA2004()
                ' The two fields are copied one by one rather than returning the business object's
                ' response itself. The caller therefore receives the instance created in this
                ' method.
                objResponse.ErrorCode = objBO.MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO.MarkInformalRepresentationAcceptedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number, which is set for the exception caught here, is implicitly converted
                ' to the String ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try
        End With
        ' Drops the local reference before returning. The response holds no reference to the
        ' business object.
        objBO = Nothing
        Return objResponse
    End Function

End Class
