' Exposes a SOAP web method that marks an informal representation as received for a PCN by passing
' the caller's request to torriZa.BO.BO_TicketTMA2004. The business object runs the operation and
' fills its own response object, and this method copies that object's error code and message into
' a new response. Exceptions from the call or from the read-back become a code and message instead
' of a SOAP fault.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Xml.Serialization
Imports System.Web.Services

<System.Web.Services.WebServiceBinding(conformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.Web.Services.WebService(Namespace:="http://www.parkingservices.example/", _
Description:="This web service contains the function to Mark Informal Representation Received to selected PCN.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkInformalRepresentationReceivedTMA2004
    Inherits System.Web.Services.WebService

    <WebMethod(description:="Web service used to Mark Informal Representation Received for the PCN selected, that Receives RequestInfo class object who contains required information to Mark Informal Representation Received, In return it will send ResponseInfo class object which will tell whether an operation is successfull, if not it will return errorCode and errorMessage.")> _
    Public Function MarkInformalRepresentationReceivedTMA2004(ByVal objRequest As MarkInformalRepresentationReceivedTMA2004RequestInfo) As MarkInformalRepresentationReceivedTMA2004ResponseInfo
        Dim objResponse As New MarkInformalRepresentationReceivedTMA2004ResponseInfo()
        Dim objTicket As New torriZa.BO.BO_TicketTMA2004()

        With objTicket
            .MarkInformalRepresentationReceivedTMA2004RequestInfo = objRequest
            Try
                ' The outcome is read back from the ticket object's response property, so the
                ' request must be set before this call.
                .MarkInformalRepresentationReceivedTMA2004()
                objResponse.ErrorCode = objTicket.MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.MarkInformalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The code is the VB Err number for the caught exception, stored as text.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objTicket = Nothing

        Return objResponse

    End Function
End Class

<System.Xml.Serialization.XmlRoot("MarkInformalRepresentationReceivedTMA2004ResponseInfo")> _
Public Class MarkInformalRepresentationReceivedTMA2004ResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <System.Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty strings make both elements appear in the serialized XML even when nothing else sets
    ''' them.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class
