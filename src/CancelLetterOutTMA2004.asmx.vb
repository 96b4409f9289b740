' Exposes one SOAP operation that passes a cancel-letter-out request to the BO_TicketTMA2004
' business object and reports the outcome as an error code and message. The web method creates the
' business object in a Using block, assigns the caller's CancelLetterOutTMA2004RequestInfo to it,
' runs CancelLetterOutTMA2004 and copies that object's response fields into a fresh response.
' Exceptions from the call are caught and turned into a code and message rather than a SOAP fault.
' The request class carries ticket, event, correspondence address, signatory and document fields
' as XML elements, and the response class carries only the code and message.
Imports System.Web.Services
Imports System.Xml.Serialization
Imports torriZa.BO

<System.Web.Services.WebService(Namespace:="http://www.parkingservices.example/", Description:="This web service contains the functions to perform the Cancel Letter Out TMA 2004 action.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class CancelLetterOutTMA2004
    Inherits WebService

    ''' <summary>
    ''' Callers must check ErrorCode and ErrorMessage, because a failure inside the business call
    ''' comes back as an ordinary response rather than being thrown.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Cancel Letter Out TMA 2004 action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function CancelLetterOutTMA2004(ByVal objRequest As CancelLetterOutTMA2004RequestInfo) As CancelLetterOutTMA2004ResponseInfo

        Dim objResponseInfo As New CancelLetterOutTMA2004ResponseInfo
        ' Using calls Dispose on the business object when the block ends, whether the method
        ' returns normally or an exception escapes the With block; the response is created
        ' outside, so it outlives the disposal.
        Using objBODocument As New BO_TicketTMA2004
            With objBODocument
                .CancelLetterOutTMA2004RequestInfo = objRequest
                Try
                    .CancelLetterOutTMA2004()
                    ' Both values are copied as the business object left them, so a Nothing code
                    ' or message is left out of the serialized response.
                    objResponseInfo.ErrorCode = .CancelLetterOutTMA2004ResponseInfo.ErrorCode
                    objResponseInfo.ErrorMessage = .CancelLetterOutTMA2004ResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' Visual Basic fills Err from the exception caught here; its Integer Number is
                    ' converted to the string ErrorCode, giving a numeric code alongside the
                    ' exception's message.
                    objResponseInfo.ErrorCode = Err.Number
                    objResponseInfo.ErrorMessage = ex.Message
                End Try
            End With
        End Using

        Return objResponseInfo
    End Function


End Class

<System.Xml.Serialization.XmlRootAttribute("CancelLetterOutTMA2004RequestInfo")>
Public Class CancelLetterOutTMA2004RequestInfo
#Region "Class Member Declarations"
    ''' <summary>
    ''' Any element missing from the request XML leaves its field at the default: 0 for the
    ''' integers, False for bitAddress, Nothing for the strings and Date.MinValue for
    ''' dtEventDateTime.
    ''' </summary>
    Private _intTicketID, _intAttendantId, _intStageId As Integer
    Private _dtEventDateTime As Date
    Private _ntxtEventNotes, _ntxtTicketCorrespodenceTextForMerge, _nvCorrespondenceName As String
    Private _nvCorrespondenceAddr1, _nvCorrespondenceAddr2, _nvCorrespondenceAddr3, _nvCorrespondenceAddr4 As String
    Private _nvCorrespondenceAddr5, _nvCorrespondencePostCode, _nvSignatoryName, _nvSignatoryTitle, _nvSignatoryPhoneNumber As String
    Private _intReasonID, _intAssignedTo As Integer
    Private _nvOperation, _nvEventDateTime As String
    Private _bitAddress As Boolean
    Private _intStoredMIMEType, _intOutputMIMEType As Integer
    ''' <summary>
    ''' The document fields are plain values: the file name, VBStoredData and letter content are
    ''' Strings, and the two MIME types are Integers that stay 0 when not sent.
    ''' </summary>
    Private _nvOriginalFileName, _VBStoredData, _ntxtLetterContent As String
#End Region


    ''' <summary>
    ''' Each XmlElementAttribute string fixes the element name on the wire, including the spelling
    ''' of ntxtTicketCorrespodenceTextForMerge, so clients must send exactly these names; renaming a
    ''' property without changing its attribute keeps the contract.
    ''' </summary>
    <XmlElementAttribute("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property


    <XmlElementAttribute("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set
    End Property

    ''' <summary>
    ''' dtEventDateTime and nvEventDateTime are separate values; setting one does not change the
    ''' other.
    ''' </summary>
    <XmlElementAttribute("dtEventDateTime")>
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElementAttribute("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property

    <XmlElementAttribute("ntxtEventNotes")>
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal Value As String)
            _ntxtEventNotes = Value
        End Set
    End Property

    <XmlElementAttribute("ntxtTicketCorrespodenceTextForMerge")>
    Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return _ntxtTicketCorrespodenceTextForMerge
        End Get
        Set(ByVal Value As String)
            _ntxtTicketCorrespodenceTextForMerge = Value
        End Set
    End Property

    <XmlElementAttribute("nvCorrespondenceName")>
    Public Property nvCorrespondenceName() As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceName = Value
        End Set
    End Property

    ''' <summary>
    ''' The five address lines and the post code are separate optional strings; a line that is not
    ''' sent stays Nothing rather than empty.
    ''' </summary>
    <XmlElementAttribute("nvCorrespondenceAddr1")>
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr1 = Value
        End Set
    End Property

    <XmlElementAttribute("nvCorrespondenceAddr2")>
    Public Property nvCorrespondenceAddr2() As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr2 = Value
        End Set
    End Property

    <XmlElementAttribute("nvCorrespondenceAddr3")>
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr3 = Value
        End Set
    End Property

    <XmlElementAttribute("nvCorrespondenceAddr4")>
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr4 = Value
        End Set
    End Property

    <XmlElementAttribute("nvCorrespondenceAddr5")>
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr5 = Value
        End Set
    End Property

    <XmlElementAttribute("nvCorrespondencePostCode")>
    Public Property nvCorrespondencePostCode() As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(ByVal Value As String)
            _nvCorrespondencePostCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Signatory name, title and phone number are stored exactly as given; the setters apply no
    ''' format checks.
    ''' </summary>
    <XmlElementAttribute("nvSignatoryName")>
    Public Property nvSignatoryName() As String
        Get
            Return _nvSignatoryName
        End Get
        Set(ByVal Value As String)
            _nvSignatoryName = Value
        End Set
    End Property

    <XmlElementAttribute("nvSignatoryTitle")>
    Public Property nvSignatoryTitle() As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(ByVal Value As String)
            _nvSignatoryTitle = Value
        End Set
    End Property

    <XmlElementAttribute("nvSignatoryPhoneNumber")>
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(ByVal Value As String)
            _nvSignatoryPhoneNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' A reason ID that is not sent arrives as 0, and this class cannot tell that apart from an
    ''' explicit 0.
    ''' </summary>
    <XmlElementAttribute("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <XmlElementAttribute("nvEventDateTime")>
    Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(ByVal Value As String)
            _nvEventDateTime = Value
        End Set
    End Property

    ''' <summary>
    ''' bitAddress is False when the element is absent, the same value a caller gets by sending
    ''' false.
    ''' </summary>
    <XmlElementAttribute("bitAddress")>
    Public Property bitAddress() As Boolean
        Get
            Return _bitAddress
        End Get
        Set(ByVal Value As Boolean)
            _bitAddress = Value
        End Set
    End Property

    <XmlElementAttribute("intAssignedTo")>
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intAssignedTo = Value
        End Set
    End Property

    <XmlElementAttribute("nvOriginalFileName")>
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            _nvOriginalFileName = Value
        End Set
    End Property

    <XmlElementAttribute("VBStoredData")>
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(ByVal Value As String)
            _VBStoredData = Value
        End Set
    End Property

    ''' <summary>
    ''' The MIME types are stored as given; this class neither checks them nor relates the stored
    ''' type to the output type.
    ''' </summary>
    <XmlElementAttribute("intStoredMIMEType")>
    Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intStoredMIMEType = Value
        End Set
    End Property

    <XmlElementAttribute("intOutputMIMEType")>
    Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intOutputMIMEType = Value
        End Set
    End Property

    <XmlElementAttribute("ntxtLetterContent")>
    Public Property ntxtLetterContent() As String
        Get
            Return _ntxtLetterContent
        End Get
        Set(ByVal Value As String)
            _ntxtLetterContent = Value
        End Set
    End Property

End Class

''' <summary>
''' Holds only the code and message copied in by the web method; its element names must match the
''' response XML that clients expect.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("CancelLetterOutTMA2004ResponseInfo")>
Public Class CancelLetterOutTMA2004ResponseInfo
#Region "Class Member Declarations"
    Private _ErrorCode As String
    Private _ErrorMessage As String
#End Region

    <XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
