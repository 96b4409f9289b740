' Exposes a single SOAP web method that hands a permit receipt request to a BO_Permit business
' object and returns the outcome. XmlSerializer builds an AddPermitReceiptRequestInfo from the
' incoming message. The method places it on the business object, calls AddReceiptDocument, then
' copies only ErrorCode and ErrorMessage from the object's own response into a fresh
' AddPermitReceiptResponseInfo. An exception raised by that call, or by reading its response, is
' caught and reported through the same two fields, so callers learn of failure from the response
' body rather than from a SOAP fault.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' XmlSerializer fills this class from the request body. Each property maps to the XML element
''' named in its XmlElementAttribute, so renaming a property leaves the wire format unchanged, while
''' editing an attribute string changes it for every client. Value-type members missing from the XML
''' keep their defaults: 0 for the Integer IDs and monPaidAmount, and False for boolIsSaveStage. An
''' omitted intStageID therefore looks the same as a sent 0.
''' </summary>
<System.Xml.Serialization.XmlRoot("AddPermitReceiptRequestInfo")>
Public Class AddPermitReceiptRequestInfo


    Private _intObjectID As Integer

    Private _intAttendantID As Integer

    Private _intOrganizationId As Integer

    Private _intSourceType As Integer

    ''' <summary>
    ''' The attachment is carried as a string, not a byte array; this class neither encodes nor
    ''' decodes it, so the text the client sends is passed on unchanged.
    ''' </summary>
    Private _binAttachment As String

    Private _nvOriginalFileName As String

    ''' <summary>
    ''' Decimal holds the paid amount exactly in base ten, so a value such as 10.10 is stored as
    ''' written; XmlSerializer writes it as an xs:decimal.
    ''' </summary>
    Private _monPaidAmount As Decimal

    Private _boolIsSaveStage As Boolean

    Private _pstrStatus As String

    Private _pstrDescCol As String

    Private _pintEventDescID As Integer

    Private _pintEventTypeID As Integer

    Private _intOperationID As Integer

    ''' <summary>
    ''' intStageID and intNextStageID are set independently; nothing here checks that they differ or
    ''' belong together.
    ''' </summary>
    Private _intStageID As Integer

    Private _intNextStageID As Integer

    Private _strNotes As String

    ''' <summary>
    ''' String members such as this stay Nothing when their element is absent, since no default is
    ''' assigned anywhere in the class.
    ''' </summary>
    Private _nvLocaleID As String


    ''' <summary>
    ''' Org Id 
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("intOrganizationId")>
    Public Property intOrganizationId() As Integer
        Get
            Return Me._intOrganizationId
        End Get
        Set
            Me._intOrganizationId = value
        End Set
    End Property


    ''' <summary>
    ''' SourceType 
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("intSourceType")>
    Public Property intSourceType() As Integer
        Get
            Return Me._intSourceType
        End Get
        Set
            Me._intSourceType = value
        End Set
    End Property


    ''' <summary>
    ''' Object ID
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("intObjectID")>
    Public Property intObjectID() As Integer
        Get
            Return Me._intObjectID
        End Get
        Set
            Me._intObjectID = value
        End Set
    End Property


    ''' <summary>
    ''' Attendant ID
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set
            Me._intAttendantID = value
        End Set
    End Property


    ''' <summary>
    ''' Attachment file
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("binAttachment")>
    Public Property binAttachment() As String
        Get
            Return Me._binAttachment
        End Get
        Set
            Me._binAttachment = value
        End Set
    End Property


    ''' <summary>
    ''' Original file name of the attachment
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("nvOriginalFileName")>
    Public Property nvOriginalFileName() As String
        Get
            Return Me._nvOriginalFileName
        End Get
        Set
            Me._nvOriginalFileName = value
        End Set
    End Property


    ''' <summary>
    ''' Paid Amount
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("monPaidAmount")>
    Public Property monPaidAmount() As Decimal
        Get
            Return Me._monPaidAmount
        End Get
        Set
            Me._monPaidAmount = value
        End Set
    End Property


    ''' <summary>
    ''' Is Save Stage
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("boolIsSaveStage")>
    Public Property boolIsSaveStage() As Boolean
        Get
            Return Me._boolIsSaveStage
        End Get
        Set
            Me._boolIsSaveStage = value
        End Set
    End Property

    ''' <summary>
    ''' Description Column
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("pstrDescCol")>
    Public Property pstrDescCol() As String
        Get
            Return Me._pstrDescCol
        End Get
        Set
            Me._pstrDescCol = value
        End Set
    End Property


    ''' <summary>
    ''' Status
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("pstrStatus")>
    Public Property pstrStatus() As String
        Get
            Return Me._pstrStatus
        End Get
        Set
            Me._pstrStatus = value
        End Set
    End Property


    ''' <summary>
    ''' Event Desc ID
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("pintEventDescID")>
    Public Property pintEventDescID() As Integer
        Get
            Return Me._pintEventDescID
        End Get
        Set
            Me._pintEventDescID = value
        End Set
    End Property


    ''' <summary>
    ''' Event Type ID 
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("pintEventTypeID")>
    Public Property pintEventTypeID() As Integer
        Get
            Return Me._pintEventTypeID
        End Get
        Set
            Me._pintEventTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Operation ID
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("intOperationID")>
    Public Property intOperationID() As Integer
        Get
            Return Me._intOperationID
        End Get
        Set
            Me._intOperationID = value
        End Set
    End Property


    ''' <summary>
    ''' Stage ID 
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set
            Me._intStageID = value
        End Set
    End Property


    ''' <summary>
    ''' Next Stage ID
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("intNextStageID")>
    Public Property intNextStageID() As Integer
        Get
            Return Me._intNextStageID
        End Get
        Set
            Me._intNextStageID = value
        End Set
    End Property


    ''' <summary>
    ''' Notes
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("strNotes")>
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set
            Me._strNotes = value
        End Set
    End Property


    ''' <summary>
    ''' Locale ID 
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set
            Me._nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer requires a public parameterless constructor to create the request; this one
    ''' initializes nothing.
    ''' </summary>
    Public Sub New()

    End Sub
End Class


''' <summary>
''' Carries only the outcome of the call. Both strings start as Nothing, and XmlSerializer leaves a
''' Nothing string out of the XML, so if the business object reports Nothing for a field, the reply
''' simply lacks that element.
''' </summary>
<System.Xml.Serialization.XmlRoot("AddPermitReceiptResponseInfo")>
Public Class AddPermitReceiptResponseInfo


    Private _ErrorCode As String

    Private _ErrorMessage As String

    Public Sub New()
    End Sub

    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set
            Me._ErrorCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            Me._ErrorMessage = value
        End Set
    End Property


End Class


''' <summary>
''' BasicProfile1_1 has ASP.NET check the service against WS-I Basic Profile 1.1 when producing its
''' description. The Namespace value qualifies the SOAP elements, so changing it breaks proxies that
''' clients already generated.
''' </summary>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1),
System.Web.Services.WebService(Namespace:="http://www.enforcement.example/",
Description:="This web service contains the functions to perform the Add Payment Receipt Generation action."),
Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Public Class AddPermitReceipt
    Inherits System.Web.Services.WebService

    <System.Web.Services.WebMethod(Description:=
     "Receives RequestInfo class object which contains required information to perform the Add Payment Receipt action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function AddPermitReceipt(ByVal objRequest As AddPermitReceiptRequestInfo) As AddPermitReceiptResponseInfo
        Dim objResponse As New AddPermitReceiptResponseInfo
        Dim ObjDBops As New torriZa.BO.BO_Permit
        With ObjDBops
            ' The request is handed over through a property, not as an argument, so it has to be
            ' set before AddReceiptDocument runs. This line sits outside the Try, so anything the
            ' setter throws is not turned into ErrorCode and ErrorMessage; it reaches the client
            ' as a SOAP fault.
            .AddPermitReceiptRequestInfo = objRequest
            Try
                .AddReceiptDocument()
                ' Only the two outcome fields are copied, not the business object's response
                ' instance itself. If AddPermitReceiptResponseInfo is Nothing, this line throws a
                ' NullReferenceException, which the Catch below reports like any other failure.
                objResponse.ErrorCode = .AddPermitReceiptResponseInfo.ErrorCode

                objResponse.ErrorMessage = .AddPermitReceiptResponseInfo.ErrorMessage


            Catch ex As Exception
                ' The Visual Basic runtime fills Err from the caught exception, and its Integer
                ' Number is converted to the String ErrorCode, so a number such as 5 becomes "5".
                ' Both fields are overwritten here, so a failure after ErrorCode was already
                ' copied still returns a matching code and message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' This clears only the local reference; it does not call Dispose on the business object.
        ObjDBops = Nothing

        Return objResponse
    End Function
End Class
