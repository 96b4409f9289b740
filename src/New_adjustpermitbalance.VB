Imports System.Web
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

''' <summary>
''' This web service contains the function to Adjust Permit Balance.
''' </summary>
<WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to Adjust Permit Balance.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class AdjustPermitBalance
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Adjust Permit Balance,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function AdjustPermitBalance(ByVal objRequest As AdjustPermitBalanceRequestInfo) As AdjustPermitBalanceResponseInfo

        Dim objResponse As New AdjustPermitBalanceResponseInfo
        Dim objPermit As New torriZa.BO.BO_Permit
        Dim objException As Exception

        With objPermit
            'Setting values to objects property.
            .AdjustPermitBalanceRequestInfo = objRequest
            Try
                'Calling operation method
                .AdjustPermitBalance()
                'Setting responce values to responseInfo object.
                objResponse = objPermit.AdjustPermitBalanceResponseInfo
            Catch objException
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = objException.Message
            End Try
        End With
        objPermit = Nothing
        Return objResponse
    End Function

End Class

<XmlRootAttribute("AdjustPermitBalanceResponseInfo")>
Public Class AdjustPermitBalanceResponseInfo
    Private _ErrorCode As String = ""
    Private _ErrorMessage As String = ""

    <XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(ByVal value As String)
            Me._ErrorCode = value
        End Set
    End Property

    <XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set(ByVal value As String)
            Me._ErrorMessage = value
        End Set
    End Property

End Class

<XmlRootAttribute("AdjustPermitBalanceRequestInfo")>
Public Class AdjustPermitBalanceRequestInfo
    Private _intAttendantID As Integer
    Private _intPermitID As Integer
    Private _intNewStageId As Integer
    Private _intReasonID As Integer
    Private _boolIsSaveStage As Boolean
    Private _pstrStatus As String
    Private _pstrDescCol As String
    Private _pintEventDescID As Integer
    Private _pintEventTypeID As Integer
    Private _strNotes As String
    Private _strEventNotes As String
    Private _AdjustedAmount As Double
    Private _intNextStageIfBalanceZero As Integer
    Private _nvLocaleID As String

    <XmlElementAttribute("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return Me._intReasonID
        End Get
        Set(ByVal Value As Integer)
            Me._intReasonID = Value
        End Set
    End Property
    <XmlElementAttribute("boolIsSaveStage")>
    Public Property boolIsSaveStage() As Boolean
        Get
            Return Me._boolIsSaveStage
        End Get
        Set(ByVal Value As Boolean)
            Me._boolIsSaveStage = Value
        End Set
    End Property
    <XmlElementAttribute("pstrDescCol")>
    Public Property pstrDescCol() As String
        Get
            Return Me._pstrDescCol
        End Get
        Set(ByVal Value As String)
            Me._pstrDescCol = Value
        End Set
    End Property
    <XmlElementAttribute("pstrStatus")>
    Public Property pstrStatus() As String
        Get
            Return Me._pstrStatus
        End Get
        Set(ByVal Value As String)
            Me._pstrStatus = Value
        End Set
    End Property
    <XmlElementAttribute("pintEventDescID")>
    Public Property pintEventDescID() As Integer
        Get
            Return Me._pintEventDescID
        End Get
        Set(ByVal Value As Integer)
            Me._pintEventDescID = Value
        End Set
    End Property
    <XmlElementAttribute("pintEventTypeID")>
    Public Property pintEventTypeID() As Integer
        Get
            Return Me._pintEventTypeID
        End Get
        Set(ByVal Value As Integer)
            Me._pintEventTypeID = Value
        End Set
    End Property
    <XmlElementAttribute("intPermitID")>
    Public Property intPermitID() As Integer
        Get
            Return Me._intPermitID
        End Get
        Set(ByVal Value As Integer)
            Me._intPermitID = Value
        End Set
    End Property
    <XmlElementAttribute("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set(ByVal Value As Integer)
            Me._intAttendantID = Value
        End Set
    End Property
    <XmlElementAttribute("strNotes")>
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set(ByVal Value As String)
            Me._strNotes = Value
        End Set
    End Property
    <XmlElementAttribute("strEventNotes")>
    Public Property strEventNotes() As String
        Get
            Return Me._strEventNotes
        End Get
        Set(ByVal Value As String)
            Me._strEventNotes = Value
        End Set
    End Property
    <XmlElementAttribute("intNewStageId")>
    Public Property intNewStageId() As Integer
        Get
            Return Me._intNewStageId
        End Get
        Set(ByVal Value As Integer)
            Me._intNewStageId = Value
        End Set
    End Property
    <XmlElementAttribute("AdjustedAmount")>
    Public Property AdjustedAmount() As Double
        Get
            Return Me._AdjustedAmount
        End Get
        Set(ByVal Value As Double)
            Me._AdjustedAmount = Value
        End Set
    End Property
    <XmlElementAttribute("intNextStageIfBalanceZero")>
    Public Property intNextStageIfBalanceZero() As Integer
        Get
            Return Me._intNextStageIfBalanceZero
        End Get
        Set(ByVal Value As Integer)
            Me._intNextStageIfBalanceZero = Value
        End Set
    End Property
    <XmlElementAttribute("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set(ByVal Value As String)
            Me._nvLocaleID = Value
        End Set
    End Property

End Class

<XmlRootAttribute("assignObjectRequestInfo")>
Public Class assignObjectRequestInfo
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intAttendantAssigned As Integer
    Private _strNotes As String
    Private _dtEventDateTime As Date
    Private _intStageID As Integer
    Private _intReasonID As Integer
    Private _intOperationID As Integer
    Private _boolIsSaveStage As Boolean
    Private _pstrStatus As String
    Private _pstrDescCol As String
    Private _pintEventDescID As Integer
    Private _pintEventTypeID As Integer
    Private _strEventNotes As String
    Private _intSourceType As Integer
    Private _bitPayment As Boolean
    Private _nvSourceTypeDesc As String
    Private _nvLocaleID As String
    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("intAttendantAssigned")>
    Public Property intAttendantAssigned() As Integer
        Get
            Return _intAttendantAssigned
        End Get
        Set(ByVal Value As Integer)
            _intAttendantAssigned = Value
        End Set
    End Property

    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    <XmlElement("intOperationID")>
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal Value As Integer)
            _intOperationID = Value
        End Set
    End Property

    <XmlElement("intSourceType")>
    Public Property intSourceType() As Integer
        Get
            Return _intSourceType
        End Get
        Set(ByVal Value As Integer)
            _intSourceType = Value
        End Set
    End Property
    <XmlElement("nvSourceTypeDesc")>
    Public Property nvSourceTypeDesc() As String
        Get
            Return _nvSourceTypeDesc
        End Get
        Set(ByVal Value As String)
            _nvSourceTypeDesc = Value
        End Set
    End Property

    <XmlElement("boolIsSaveStage")>
    Public Property boolIsSaveStage() As Boolean
        Get
            Return _boolIsSaveStage
        End Get
        Set(ByVal Value As Boolean)
            _boolIsSaveStage = Value
        End Set
    End Property
    <XmlElement("pstrStatus")>
    Public Property pstrStatus() As String
        Get
            Return _pstrStatus
        End Get
        Set(ByVal Value As String)
            _pstrStatus = Value
        End Set
    End Property
    <XmlElement("pstrDescCol")>
    Public Property pstrDescCol() As String
        Get
            Return _pstrDescCol
        End Get
        Set(ByVal Value As String)
            _pstrDescCol = Value
        End Set
    End Property
    <XmlElement("pintEventDescID")>
    Public Property pintEventDescID() As Integer
        Get
            Return _pintEventDescID
        End Get
        Set(ByVal Value As Integer)
            _pintEventDescID = Value
        End Set
    End Property
    <XmlElement("pintEventTypeID")>
    Public Property pintEventTypeID() As Integer
        Get
            Return _pintEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _pintEventTypeID = Value
        End Set
    End Property
    <XmlElement("strEventNotes")>
    Public Property strEventNotes() As String
        Get
            Return _strEventNotes
        End Get
        Set(ByVal Value As String)
            _strEventNotes = Value
        End Set
    End Property
    <XmlElement("bitPayment")>
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
        End Set
    End Property
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set(ByVal value As String)
            Me._nvLocaleID = value
        End Set
    End Property

End Class
