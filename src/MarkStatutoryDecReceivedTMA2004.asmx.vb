Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Exposes one SOAP method for marking a statutory declaration as received, backed by
''' BO_TicketTMA2004.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.permits.example/", Description:="This web service contains the functions to Perform Mark Statutory Declaration Received TMA 2004 Action.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class MarkStatutoryDecReceivedTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Returns a fresh response carrying only the error code and message that BO_TicketTMA2004
    ''' leaves on its own response object after the call. Any exception, including one from a
    ''' missing response object there, is caught and reported the same way.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Statutory Declaration Received TMA 2004 operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function MarkStatutoryDecReceivedTMA2004(ByVal objRequest As MarkStatutoryDecReceivedTMA2004RequestInfo) As MarkStatutoryDecReceivedTMA2004ResponseInfo
        Dim objResponse As New MarkStatutoryDecReceivedTMA2004ResponseInfo
        Dim _objMarkStatutoryDecReceivedTMA2004 As New BO_TicketTMA2004
        _objMarkStatutoryDecReceivedTMA2004.MarkStatutoryDecReceivedTMA2004RequestInfo = objRequest
        Try
            _objMarkStatutoryDecReceivedTMA2004.MarkStatutoryDecReceivedTMA2004()
            objResponse.ErrorCode = _objMarkStatutoryDecReceivedTMA2004.MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorCode
            objResponse.ErrorMessage = _objMarkStatutoryDecReceivedTMA2004.MarkStatutoryDecReceivedTMA2004ResponseInfo.ErrorMessage
        Catch objException As Exception
            ' Err.Number, filled by Visual Basic from the caught exception, becomes the error code
            ' as text.
            objResponse.ErrorCode = Err.Number
            objResponse.ErrorMessage = objException.Message
        End Try
        _objMarkStatutoryDecReceivedTMA2004 = Nothing
        Return objResponse
    End Function
End Class
