' Exposes one SOAP web method that passes a NoticeOfRejectionletterOutTMA2004RequestInfo to a
' BO_TicketTMA2004 object and runs its NoticeOfRejectionLetterOutTMA2004 method. It returns a
' response holding the error code and message that object reports. The business object is created
' in a Using block, so it is disposed once the response is filled, whether the call succeeded or
' threw. The request class is a flat XML-mapped holder with each private field declared just above
' its property. The response class holds only ErrorCode and ErrorMessage, and both start as
' Nothing because it has no constructor.
Imports System.Web.Services
Imports System.Xml.Serialization


''' <summary>
''' the webservice containing the function to save the notice of rejection letter out
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the Notice Of Rejection Letter Out TMA 2004 action.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class NoticeOfRejectionLetterOutTMA2004
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' The method takes no arguments, so the request reaches the business object only through the
    ''' property set before the call. The response is built from that object's own response fields.
    ''' Exceptions are converted into Err.Number text and the exception message.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Notice Of Rejection Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function NoticeOfrejectionLetterOutTMA2004(ByVal objRequest As NoticeOfRejectionletterOutTMA2004RequestInfo) As NoticeOfRejectionletterOutTMA2004ResponseInfo

        Dim objResponse As NoticeOfRejectionletterOutTMA2004ResponseInfo = New NoticeOfRejectionletterOutTMA2004ResponseInfo

        ' Constructing the business object is outside the Try, so an exception there is not
        ' reported through ErrorCode and instead propagates as a SOAP fault. Anything thrown
        ' inside the block still gets Dispose from the Using.
        Using objBO As New torriZa.BO.BO_TicketTMA2004
            With objBO
                .NoticeOfRejectionLetterOutTMA2004RequestInfo = objRequest
                Try
                    .NoticeOfRejectionLetterOutTMA2004()

                    ' If the business object leaves its response object as Nothing, this line
                    ' throws NullReferenceException. The Catch then reports it like any other
                    ' failure.
                    objResponse.ErrorCode = objBO.NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objBO.NoticeOfRejectionletterOutTMA2004ResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' Err.Number is an Integer converted implicitly to the String ErrorCode; a
                    ' number such as 91 becomes the text "91".
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using

        Return objResponse
    End Function
End Class


''' <summary>
''' information required to do Notice Of Rejection Letter Out action
''' </summary>
<XmlRootAttribute("NoticeOfRejectionletterOutTMA2004RequestInfo")>
Public Class NoticeOfRejectionletterOutTMA2004RequestInfo
    Private _nvOperation As String
    Private _intTicketID As Integer
    ''' <summary>
    ''' An absent element leaves 0, which cannot be told apart here from an explicit 0 sent by the
    ''' caller.
    ''' </summary>
    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property
    Private _intAttendantId As Integer
    ''' <summary>
    ''' The element name intAttendantId ends in a lower-case d, unlike the intAttendantID elements
    ''' of the other request classes here. XML element names are case-sensitive, so a caller reusing
    ''' one shape for both must change the casing.
    ''' </summary>
    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set
    End Property
    Private _dtEventDateTime As DateTime
    ''' <summary>
    ''' Parsed from XML date-time form and left at DateTime.MinValue when absent. It is carried
    ''' alongside nvEventDateTime, which is free text that the serializer neither parses nor checks
    ''' against this value.
    ''' </summary>
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    Private _intStageId As Integer
    ''' <summary>
    ''' The XML element is intStageID with a capital D while the field is _intStageId. Callers must
    ''' match the element name, not the field name.
    ''' </summary>
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property
    Private _ntxtEventNotes As String
    <XmlElement("ntxtEventNotes")>
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal Value As String)
            _ntxtEventNotes = Value
        End Set
    End Property
    Private _ntxtTicketCorrespodenceTextForMerge As String
    ''' <summary>
    ''' The element name keeps the spelling Correspodence, so callers must send that exact spelling
    ''' for the value to be bound. An element spelled any other way is ignored by the serializer,
    ''' and the property stays Nothing.
    ''' </summary>
    <XmlElement("ntxtTicketCorrespodenceTextForMerge")>
    Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return _ntxtTicketCorrespodenceTextForMerge
        End Get
        Set(ByVal Value As String)
            _ntxtTicketCorrespodenceTextForMerge = Value
        End Set
    End Property
    Private _nvCorrespondenceName As String
    <XmlElement("nvCorrespondenceName")>
    Public Property nvCorrespondenceName() As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceName = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr1 As String
    <XmlElement("nvCorrespondenceAddr1")>
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr1 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr2 As String
    <XmlElement("nvCorrespondenceAddr2")>
    Public Property nvCorrespondenceAddr2() As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr2 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr3 As String
    <XmlElement("nvCorrespondenceAddr3")>
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr3 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr4 As String
    <XmlElement("nvCorrespondenceAddr4")>
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr4 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr5 As String
    <XmlElement("nvCorrespondenceAddr5")>
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr5 = Value
        End Set
    End Property
    Private _nvCorrespondencePostCode As String
    <XmlElement("nvCorrespondencePostCode")>
    Public Property nvCorrespondencePostCode() As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(ByVal Value As String)
            _nvCorrespondencePostCode = Value
        End Set
    End Property
    Private _nvSignatoryName As String
    <XmlElement("nvSignatoryName")>
    Public Property nvSignatoryName() As String
        Get
            Return _nvSignatoryName
        End Get
        Set(ByVal Value As String)
            _nvSignatoryName = Value
        End Set
    End Property
    Private _nvSignatoryTitle As String
    <XmlElement("nvSignatoryTitle")>
    Public Property nvSignatoryTitle() As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(ByVal Value As String)
            _nvSignatoryTitle = Value
        End Set
    End Property
    Private _nvSignatoryPhoneNumber As String
    <XmlElement("nvSignatoryPhoneNumber")>
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(ByVal Value As String)
            _nvSignatoryPhoneNumber = Value
        End Set
    End Property
    Private _intReasonID As Integer
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    Private _nvEventDateTime As String
    <XmlElement("nvEventDateTime")>
    Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(ByVal value As String)
            _nvEventDateTime = value
        End Set
    End Property
    Private _bitAddress As Boolean
    ''' <summary>
    ''' Bound as an XML boolean, so the serializer accepts "true"/"false" or "1"/"0". The field
    ''' stays False when the element is missing.
    ''' </summary>
    <XmlElement("bitAddress")>
    Public Property bitAddress() As Boolean
        Get
            Return _bitAddress
        End Get
        Set(ByVal value As Boolean)
            _bitAddress = value
        End Set
    End Property
    Private _intAssignedTo As Integer
    <XmlElement("intAssignedTo")>
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intAssignedTo = Value
        End Set
    End Property
    Private _nvOriginalFileName As String
    <XmlElement("nvOriginalFileName")>
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            _nvOriginalFileName = Value
        End Set
    End Property
    Private _VBStoredData As String
    ''' <summary>
    ''' Carried as a plain string. The serializer applies no encoding or size check to it, so
    ''' whatever text the caller sends is handed on unchanged.
    ''' </summary>
    <XmlElement("VBStoredData")>
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(ByVal Value As String)
            _VBStoredData = Value
        End Set
    End Property

    Private _intStoredMIMEType As Integer
    ''' <summary>
    ''' Plain integer with no validation here. An absent element leaves 0, and the same holds for
    ''' intOutputMIMEType below.
    ''' </summary>
    <XmlElement("intStoredMIMEType")>
    Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intStoredMIMEType = Value
        End Set
    End Property

    Private _intOutputMIMEType As Integer
    <XmlElement("intOutputMIMEType")>
    Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intOutputMIMEType = Value
        End Set
    End Property
    Private _ntxtLetterContent As String
    <XmlElement("ntxtLetterContent")>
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
''' NoticeOfRejectionletterOutTMA2004 ResponseInfo type
''' </summary>
<XmlRootAttribute("NoticeOfRejectionletterOutTMA2004ResponseInfo")>
Public Class NoticeOfRejectionletterOutTMA2004ResponseInfo
    Private _ErrorCode As String
    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property
    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property
End Class
