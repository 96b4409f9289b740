Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Web.Script.Services
Imports System.Xml.Serialization
Imports torriZa.BO
Imports torriZa.DS

''' <summary>
''' This web service contains the functions to perform the Statement of Truth Letter Out action.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the Statement of Truth Letter Out action.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class StatementOfTruthLetterOut
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to perform the Statement Of Truth Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    ''' <param name="objRequest">Receives RequestInfo class object which contains required information to perform the Statement Of Truth Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.</param>

    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Statement Of Truth Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
 Function StatementOfTruthLetterOut(ByVal objRequest As StatementOfTruthLetterOutRequestInfo) As StatementOfTruthLetterOutResponseInfo

        ' The response class has no constructor, so ErrorCode and ErrorMessage remain Nothing
        ' unless they are set below.
        Dim objResponse As New StatementOfTruthLetterOutResponseInfo
        ' Here the business object is disposed at End Using. The Try sits inside the Using, so
        ' exceptions are caught and recorded before disposal runs.
        Using objticket As New BO_Ticket
            With objticket
                ' The whole request is handed over before StatementOfTruthLetterOut runs. That
                ' call takes no arguments, so this property is the only route shown for the
                ' request to reach it.
                .StatementOfTruthLetterOutRequestInfo = objRequest
                Try
                    .StatementOfTruthLetterOut()
                    ' Only the two error strings are copied, so the response keeps its values
                    ' after the ticket object is disposed.
                    objResponse.ErrorCode = objticket.StatementOfTruthLetterOutResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objticket.StatementOfTruthLetterOutResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' Err.Number, an Integer, is converted to text for ErrorCode. Any values
                    ' copied from the ticket's response are overwritten.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try

            End With
        End Using

        ' Returned after End Using, so disposal of the ticket object has already run. The response
        ' holds its own references to the copied strings.
        Return objResponse
    End Function
End Class
''' <summary>
''' Request for the letter-out action: ticket and stage identifiers, correspondence address lines,
''' signatory details, stored document data and event fields, each mapped to an XML element. Absent
''' Integer elements stay 0, the Boolean stays False, the Date stays DateTime.MinValue and strings
''' stay Nothing. No member is checked in this class.
''' </summary>
<XmlRoot("StatementOfTruthLetterOutRequestInfo")> _
Public Class StatementOfTruthLetterOutRequestInfo
#Region "Properties"
    Private _intTicketID As Integer

    <XmlElement("intTicketID")> _
   Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property
    Private _intAttendantId As Integer
    <XmlElement("intAttendantId")> _
   Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set
    End Property
    ''' <summary>
    ''' Event time as a Date. nvEventDateTime below carries a separate text form, and nothing in
    ''' this class keeps the two in step.
    ''' </summary>
    Private _dtEventDateTime As Date
    <XmlElement("dtEventDateTime")> _
   Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property
    ''' <summary>
    ''' The field is spelled _intStageId, while the property and the XML element use intStageID. The
    ''' element name is case-sensitive.
    ''' </summary>
    Private _intStageId As Integer

    <XmlElement("intStageID")> _
   Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property
    Private _ntxtEventNotes As String
    <XmlElement("ntxtEventNotes")> _
   Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal Value As String)
            _ntxtEventNotes = Value
        End Set
    End Property
    ''' <summary>
    ''' Text for the merge step. The XML element repeats the property's own spelling exactly, so
    ''' senders must match it.
    ''' </summary>
    Private _ntxtTicketCorrespodenceTextForMerge As String
    <XmlElement("ntxtTicketCorrespodenceTextForMerge")> _
   Public Property ntxtTicketCorrespodenceTextForMerge() As String
        Get
            Return _ntxtTicketCorrespodenceTextForMerge
        End Get
        Set(ByVal Value As String)
            _ntxtTicketCorrespodenceTextForMerge = Value
        End Set
    End Property
    ''' <summary>
    ''' Addressee name. The five address lines and the post code below are independent strings, and
    ''' no order or count is enforced here.
    ''' </summary>
    Private _nvCorrespondenceName As String
    <XmlElement("nvCorrespondenceName")> _
   Public Property nvCorrespondenceName() As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceName = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr1 As String
    <XmlElement("nvCorrespondenceAddr1")> _
    Public Property nvCorrespondenceAddr1() As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr1 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr2 As String
    <XmlElement("nvCorrespondenceAddr2")> _
   Public Property nvCorrespondenceAddr2() As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr2 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr3 As String
    <XmlElement("nvCorrespondenceAddr3")> _
    Public Property nvCorrespondenceAddr3() As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr3 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr4 As String

    <XmlElement("nvCorrespondenceAddr4")> _
    Public Property nvCorrespondenceAddr4() As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr4 = Value
        End Set
    End Property
    Private _nvCorrespondenceAddr5 As String
    <XmlElement("nvCorrespondenceAddr5")> _
    Public Property nvCorrespondenceAddr5() As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(ByVal Value As String)
            _nvCorrespondenceAddr5 = Value
        End Set
    End Property
    Private _nvCorrespondencePostCode As String
    <XmlElement("nvCorrespondencePostCode")> _
    Public Property nvCorrespondencePostCode() As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(ByVal Value As String)
            _nvCorrespondencePostCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Signatory name, title and phone number travel as plain strings, with no format checks in
    ''' this class.
    ''' </summary>
    Private _nvSignatoryName As String
    <XmlElement("nvSignatoryName")> _
    Public Property nvSignatoryName() As String
        Get
            Return _nvSignatoryName
        End Get
        Set(ByVal Value As String)
            _nvSignatoryName = Value
        End Set
    End Property
    Private _nvSignatoryTitle As String
    <XmlElement("nvSignatoryTitle")> _
    Public Property nvSignatoryTitle() As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(ByVal Value As String)
            _nvSignatoryTitle = Value
        End Set
    End Property
    Private _nvSignatoryPhoneNumber As String
    <XmlElement("nvSignatoryPhoneNumber")> _
    Public Property nvSignatoryPhoneNumber() As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(ByVal Value As String)
            _nvSignatoryPhoneNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Reason identifier, 0 when the element is absent.
    ''' </summary>
    Private _intReasonID As Integer
    <XmlElement("intReasonID")> _
   Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    ''' <summary>
    ''' Text form of the event time, separate from dtEventDateTime. Its format is not parsed or
    ''' checked in this class.
    ''' </summary>
    Private _nvEventDateTime As String
    <XmlElement("nvEventDateTime")> _
   Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(ByVal Value As String)
            _nvEventDateTime = Value
        End Set
    End Property
    ''' <summary>
    ''' An omitted element leaves this False.
    ''' </summary>
    Private _bitAddress As Boolean
    <XmlElement("bitAddress")> _
   Public Property bitAddress() As Boolean
        Get
            Return _bitAddress
        End Get
        Set(ByVal Value As Boolean)
            _bitAddress = Value
        End Set
    End Property
    ''' <summary>
    ''' Integer that is 0 when absent. Nothing here relates it to intAttendantId.
    ''' </summary>
    Private _intAssignedTo As Integer
    <XmlElement("intAssignedTo")> _
   Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intAssignedTo = Value
        End Set
    End Property
    ''' <summary>
    ''' File name passed on as it arrived.
    ''' </summary>
    Private _nvOriginalFileName As String
    <XmlElement("nvOriginalFileName")> _
   Public Property nvOriginalFileName() As String
        Get
            Return _nvOriginalFileName
        End Get
        Set(ByVal Value As String)
            _nvOriginalFileName = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored document data carried as a String, so the serializer does no binary decoding. The two
    ''' MIME type fields below are Integer codes whose meaning is not defined here.
    ''' </summary>
    Private _VBStoredData As String
    <XmlElement("VBStoredData")> _
   Public Property VBStoredData() As String
        Get
            Return _VBStoredData
        End Get
        Set(ByVal Value As String)
            _VBStoredData = Value
        End Set
    End Property
    Private _intStoredMIMEType As Integer
    <XmlElement("intStoredMIMEType")> _
   Public Property intStoredMIMEType() As Integer
        Get
            Return _intStoredMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intStoredMIMEType = Value
        End Set
    End Property
    Private _intOutputMIMEType As Integer
    <XmlElement("intOutputMIMEType")> _
   Public Property intOutputMIMEType() As Integer
        Get
            Return _intOutputMIMEType
        End Get
        Set(ByVal Value As Integer)
            _intOutputMIMEType = Value
        End Set
    End Property
    ''' <summary>
    ''' Letter body as text, Nothing when absent.
    ''' </summary>
    Private _ntxtLetterContent As String
    <XmlElement("ntxtLetterContent")> _
   Public Property ntxtLetterContent() As String
        Get
            Return _ntxtLetterContent
        End Get
        Set(ByVal Value As String)
            _ntxtLetterContent = Value
        End Set
    End Property
    ''' <summary>
    ''' Stage to move to, held apart from intStageID above. Both default to 0 when omitted.
    ''' </summary>
    Private _intNextStageID As Integer
    <XmlElement("intNextStageID")> _
   Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal Value As Integer)
            _intNextStageID = Value
        End Set
    End Property
    ''' <summary>
    ''' Event type and description identifiers, each 0 when its element is absent.
    ''' </summary>
    Private _intEventTypeID As Integer

    <XmlElement("intEventTypeID")> _
   Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property
    Private _intEventDescID As Integer
    <XmlElement("intEventDescID")> _
   Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property
    ''' <summary>
    ''' Free-text description and status strings, Nothing when absent.
    ''' </summary>
    Private _nvDesc As String
    <XmlElement("nvDesc")> _
   Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property
    Private _nvStatus As String
    <XmlElement("nvStatus")> _
   Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property
#End Region
End Class
''' <summary>
''' Response for the letter-out call, holding only an error code and message as the web method sets
''' them.
''' </summary>
<XmlRoot("StatementOfTruthLetterOutResponseInfo")> _
Public Class StatementOfTruthLetterOutResponseInfo
    ''' <summary>
    ''' String type, so the Integer from Err.Number in the Catch branch is stored in its text form.
    ''' </summary>
    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property
    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property
End Class
