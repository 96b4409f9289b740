Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.ticketing.example/", Description:="This web service contains the functions to perform the Notice of Acceptance Letter Out action.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class NoticeOfAcceptanceLetterOut
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Copies the request into a BO_Ticket, runs its letter-out action, and copies the error code
    ''' and message the action set into a new response object. Callers can tell success from failure
    ''' only by reading those two fields.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function NoticeOfAcceptanceLetterOut(ByVal objRequest As NoticeOfAcceptanceLetterOutRequestInfo) As NoticeOfAcceptanceLetterOutResponseInfo

        Dim objRes As New NoticeOfAcceptanceLetterOutResponseInfo
        ' Using disposes the business object after the response fields have been copied out, and
        ' also when the action throws.
        Using objBO As New BO_Ticket

            With objBO
                ' Assign the request before running the action, because the action method takes no
                ' arguments and reads everything from this property.
                .NoticeOfAcceptanceLetterOutRequestInfo = objRequest
                Try
                    .NoticeOfAcceptanceLetterOut()
                    ' These values are read after the action returns, so the response carries
                    ' whatever BO_Ticket stored during the call.
                    objRes.ErrorCode = .NoticeOfAcceptanceLetterOutResponseInfo.ErrorCode
                    objRes.ErrorMessage = .NoticeOfAcceptanceLetterOutResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' The Catch sets Err.Number, an integer, which is converted to text for the
                    ' string ErrorCode. The exception is not rethrown, so the web method still
                    ' returns a normal response rather than a fault.
                    objRes.ErrorCode = Err.Number
                    objRes.ErrorMessage = ex.Message
                End Try
            End With

        End Using

        Return objRes

    End Function

End Class

''' <summary>
''' Defines the XML request body, with each property mapped to a child element of the given name.
''' When XmlSerializer finds an element missing, it leaves an integer at 0, a Boolean at False, a
''' DateTime at DateTime.MinValue, and a string at Nothing.
''' </summary>
<System.Xml.Serialization.XmlRoot("NoticeOfAcceptanceLetterOutRequestInfo")>
Public Class NoticeOfAcceptanceLetterOutRequestInfo
    Private _intTicketID As Integer
    Private _intAttendantId As Integer

    ''' <summary>
    ''' The event time arrives in two forms: this typed DateTime and the nvEventDateTime string.
    ''' Nothing in this class keeps the two in step.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    Private _intStageId As Integer
    Private _ntxtEventNotes As String
    ''' <summary>
    ''' The element name is spelled exactly as the property, so a client must send
    ''' "ntxtTicketCorrespodenceTextForMerge" with that spelling or the value stays Nothing.
    ''' </summary>
    Private _ntxtTicketCorrespodenceTextForMerge As String

    ''' <summary>
    ''' The recipient block is a name, five address lines and a post code, each its own optional
    ''' string element.
    ''' </summary>
    Private _nvCorrespondenceName As String
    Private _nvCorrespondenceAddr1 As String
    Private _nvCorrespondenceAddr2 As String
    Private _nvCorrespondenceAddr3 As String
    Private _nvCorrespondenceAddr4 As String
    Private _nvCorrespondenceAddr5 As String
    Private _nvCorrespondencePostCode As String

    ''' <summary>
    ''' The signatory details are plain strings, and this class applies no format or length checks
    ''' to them.
    ''' </summary>
    Private _nvSignatoryName As String
    Private _nvSignatoryTitle As String
    Private _nvSignatoryPhoneNumber As String

    ''' <summary>
    ''' An absent reason element deserializes to 0, which cannot be told apart from a reason id that
    ''' is really 0.
    ''' </summary>
    Private _intReasonID As Integer
    Private _nvEventDateTime As String

    ''' <summary>
    ''' XmlSerializer reads and writes this flag as "true" or "false". If the element is missing, it
    ''' is False.
    ''' </summary>
    Private _bitAddress As Boolean
    Private _intAssignedTo As Integer

    ''' <summary>
    ''' Both MIME types are carried as integers; this class does not map them to content types.
    ''' </summary>
    Private _intStoredMIMEType As Integer
    Private _intOutputMIMEType As Integer

    Private _nvOriginalFileName As String
    ''' <summary>
    ''' Declared as a string, so any stored data travels as XML text, not as a byte array.
    ''' </summary>
    Private _VBStoredData As String

    Private _ntxtLetterContent As String

    <System.Xml.Serialization.XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property
    ''' <summary>
    ''' The XML element is "intStageID" while the backing field is _intStageId. Clients must use the
    ''' element name, because XML names are case-sensitive.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ntxtEventNotes")>
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal value As String)
            _ntxtEventNotes = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ntxtTicketCorrespodenceTextForMerge")>
    Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return _ntxtTicketCorrespodenceTextForMerge
        End Get
        Set(ByVal value As String)
            _ntxtTicketCorrespodenceTextForMerge = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvCorrespondenceName")>
    Public Property nvCorrespondenceName() As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceName = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr1")>
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr1 = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr2")>
    Public Property nvCorrespondenceAddr2() As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr2 = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr3")>
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr3 = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr4")>
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr4 = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvCorrespondenceAddr5")>
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr5 = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvCorrespondencePostCode")>
    Public Property nvCorrespondencePostCode() As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(ByVal value As String)
            _nvCorrespondencePostCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvSignatoryName")>
    Public Property nvSignatoryName() As String
        Get
            Return _nvSignatoryName
        End Get
        Set(ByVal value As String)
            _nvSignatoryName = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvSignatoryTitle")>
    Public Property nvSignatoryTitle() As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(ByVal value As String)
            _nvSignatoryTitle = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvSignatoryPhoneNumber")>
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(ByVal value As String)
            _nvSignatoryPhoneNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as free text. This class does not parse it or check it against dtEventDateTime.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("nvEventDateTime")>
    Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(ByVal value As String)
            _nvEventDateTime = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("bitAddress")>
    Public Property bitAddress() As Boolean
        Get
            Return _bitAddress
        End Get
        Set(ByVal value As Boolean)
            _bitAddress = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intAssignedTo")>
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intAssignedTo = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("nvOriginalFileName")>
    Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal value As String)
            _nvOriginalFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Since this is a string, any binary content has to be encoded as text by the client and
    ''' decoded by the consumer.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("VBStoredData")>
    Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(ByVal value As String)
            _VBStoredData = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intStoredMIMEType")>
    Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(ByVal value As Integer)
            _intStoredMIMEType = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intOutputMIMEType")>
    Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEType
        End Get
        Set(ByVal value As Integer)
            _intOutputMIMEType = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ntxtLetterContent")>
    Public Property ntxtLetterContent() As String
        Get
            Return _ntxtLetterContent
        End Get
        Set(ByVal value As String)
            _ntxtLetterContent = value
        End Set
    End Property
End Class

''' <summary>
''' Returned to the caller. Both fields are strings, so a numeric Err.Number from the catch path
''' appears in its text form.
''' </summary>
<System.Xml.Serialization.XmlRoot("NoticeOfAcceptanceLetterOutResponseInfo")>
Public Class NoticeOfAcceptanceLetterOutResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String
    <System.Xml.Serialization.XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
