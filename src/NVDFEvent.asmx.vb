Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' Declares that the SOAP binding of this ASMX service follows WS-I Basic Profile 1.1, which
''' constrains the WSDL the framework generates for ap.
''' </summary>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to add Witness.")>
Public Class NVDFEvent
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object which contains required information for add Witness Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function ap(ByVal objRequest As NVDFEventRequestInfo) As NVDFEventResponseInfo
        Dim objNVDFEventResponseInfo As New NVDFEventResponseInfo
        Dim objEPReader As New torriZa.BO.BO_EPReader()
        With objEPReader
            ' The request is handed over before the Try, so an exception while assigning it is not
            ' turned into an error code and reaches the caller as a SOAP fault.
            .NVDFEventRequestInfo = objRequest
            Try
                .NVDFEvent()
                ' Only ErrorCode and ErrorMessage are copied from the reader's own response into
                ' the fresh object returned here.
                objNVDFEventResponseInfo.ErrorCode = objEPReader.NVDFEventResponseInfo.ErrorCode
                objNVDFEventResponseInfo.ErrorMessage = objEPReader.NVDFEventResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is set by the runtime from the caught exception, so this code
                ' reflects whatever NVDFEvent or the read of its response threw.
                objNVDFEventResponseInfo.ErrorCode = Err.Number
                objNVDFEventResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        objEPReader = Nothing
        Return objNVDFEventResponseInfo
    End Function

End Class
