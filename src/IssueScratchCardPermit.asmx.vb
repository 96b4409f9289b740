' Exposes one SOAP web method that hands a scratch-card permit request to BO_PermitScratchCard,
' runs its IssueScratchCardPermit operation and returns that object's response. Exceptions are
' turned into an error code and message, and the response class defines the XML shape returned to
' clients.
Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports torriZa.BO


<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<WebService(Namespace:="http://www.parking-services.example/", Description:="This web service contains the function to Issue Scratch Card Permit.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class IssueScratchCardPermit
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Issue Scratch Card Permit, In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Function IssueScratchCardPermit(ByVal objRequest As IssueScratchCardPermitRequestInfo) As IssueScratchCardPermitResponseInfo
        Dim objResponse As New IssueScratchCardPermitResponseInfo
        Dim ObjBOPermit As New BO_PermitScratchCard
        With ObjBOPermit
            .IssueScratchCardPermitRequestInfo = objRequest
            Try
                .IssueScratchCardPermit()
                ' On success the business object's own response instance is returned, replacing
                ' the one created above. Its ErrorCode and intScratchCardSaleID are whatever that
                ' object set.
                objResponse = .IssueScratchCardPermitResponseInfo
            Catch ex As Exception
                ' Err.Number is the Visual Basic error number for the caught exception, stored as
                ' text.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ObjBOPermit = Nothing
        Return objResponse
    End Function

End Class

<XmlRoot("IssueScratchCardPermitResponseInfo")> _
Public Class IssueScratchCardPermitResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String
    Private _intScratchCardSaleID As Integer

    <XmlElement("intScratchCardSaleID")> _
    Public Property intScratchCardSaleID() As Integer
        Get
            Return _intScratchCardSaleID
        End Get
        Set(ByVal Value As Integer)
            _intScratchCardSaleID = Value
        End Set
    End Property

    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Starting both strings as empty makes the serializer write empty ErrorCode and ErrorMessage
    ''' elements instead of omitting them when nothing else sets them. intScratchCardSaleID stays 0
    ''' in that case.
    ''' </summary>
    Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class
