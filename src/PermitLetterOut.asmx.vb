Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.DB
Imports torriZa.Utils
Imports torriZa.BO
Imports torriZa.Common
Imports System.Xml.Serialization

''' <summary>
''' This class contains web methods to perform the Permit Letter Out action
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to perform the Permit Letter Out action.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class PermitLetterOut
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to perform the Permit Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Permit Letter Out action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function addToMailMerge(ByVal objRequest As PermitletterOutRequestInfo) As PermitletterOutResponseInfo
        ' The response object is created before the business object, so one instance can be
        ' returned on both the success path and the exception path.
        Dim objResponse As New PermitletterOutResponseInfo
        ' Using disposes the BO_Permit instance when the block exits, including when an exception
        ' is thrown inside the Try.
        Using objBOPermit As New torriZa.BO.BO_Permit
            With objBOPermit
                ' The request is handed over through a property before GetPermitletterOut is
                ' called. That call takes no arguments, so this assignment is the only input this
                ' method gives it.
                .PermitletterOutRequestInfo = objRequest
                Try
                    ' The Try wraps only the business call and the copying of its results. This
                    ' turns a failure into fields on the response instead of a SOAP fault.
                    .GetPermitletterOut()
                    ' Only the code and message are copied from the business object's own response
                    ' object, not the object itself. The caller therefore gets a separate
                    ' PermitletterOutResponseInfo that lives on after the Using block disposes
                    ' objBOPermit.
                    objResponse.ErrorCode = objBOPermit.PermitLetterOutResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objBOPermit.PermitLetterOutResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' ErrorCode is a string, so the numeric Err.Number is converted with CStr.
                    ' Inside a Catch, the VB Err object reflects the caught exception.
                    objResponse.ErrorCode = CStr(Err.Number)
                    ' The exception's message becomes the error text, so callers see the raw
                    ' failure reason.
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        ' The method always returns a response. Callers must inspect ErrorCode and ErrorMessage to
        ' tell success from failure, because no exception crosses the service boundary from the
        ' wrapped call.
        Return objResponse
    End Function

End Class

''' <summary>
''' Class which represents Request object for Permit Letter Out Action.
''' </summary>
<XmlRoot("PermitletterOutRequestInfo")> _
Public Class PermitletterOutRequestInfo
    ''' <summary>
    ''' These private fields hold the values behind the serialized properties. When XmlSerializer
    ''' builds this object and an element is missing, the Integer fields stay 0 and the String
    ''' fields stay Nothing.
    ''' </summary>
    Private _intPermitID As Integer
    Private _intAttendantId As Integer
    ''' <summary>
    ''' The event time is carried twice, as a DateTime here and as a string in _nvEventDateTime.
    ''' Neither property sets or reads the other.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    Private _intStageId As Integer
    Private _ntxtEventNotes As String
    Private _ntxtPermitCorrespodenceTextForMerge As String
    Private _nvCorrespondenceName As String
    Private _nvCorrespondenceAddr1 As String
    Private _nvCorrespondenceAddr2 As String
    Private _nvCorrespondenceAddr3 As String
    Private _nvCorrespondenceAddr4 As String
    Private _nvCorrespondenceAddr5 As String
    Private _nvCorrespondencePostCode As String
    Private _nvSignatoryName As String
    Private _nvSignatoryTitle As String
    Private _nvSignatoryPhoneNumber As String
    Private _intReasonID As Integer
    Private _intAssignedTo As Integer
    Private _nvOperation As String
    Private _nvEventDateTime As String

    ''' <summary>
    ''' Each XmlElement attribute fixes the wire name. Renaming a property keeps the XML contract,
    ''' but changing an attribute's string breaks existing clients.
    ''' </summary>
    <XmlElement("intPermitID")> _
    Public Property intPermitID As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal value As Integer)
            _intPermitID = value
        End Set
    End Property

    <XmlElement("intAttendantId")> _
    Public Property intAttendantId As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal value As Integer)
            _intAttendantId = value
        End Set
    End Property

    ''' <summary>
    ''' If the element is omitted, dtEventDateTime stays at DateTime.MinValue, because DateTime is a
    ''' value type and cannot be Nothing.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' The XML element name is intStageID, while the backing field is _intStageId. The attribute
    ''' string, not the field, decides the element's casing.
    ''' </summary>
    <XmlElement("intStageID")> _
    Public Property intStageID As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal value As Integer)
            _intStageId = value
        End Set
    End Property

    <XmlElement("ntxtEventNotes")> _
    Public Property ntxtEventNotes As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal value As String)
            _ntxtEventNotes = value
        End Set
    End Property

    ''' <summary>
    ''' The element name has the same spelling as the property. Any correction must change both
    ''' together, or deserialization will silently leave the value Nothing.
    ''' </summary>
    <XmlElement("ntxtPermitCorrespodenceTextForMerge")> _
    Public Property ntxtPermitCorrespodenceTextForMerge As String
        Get
            Return _ntxtPermitCorrespodenceTextForMerge
        End Get
        Set(ByVal value As String)
            _ntxtPermitCorrespodenceTextForMerge = value
        End Set
    End Property

    <XmlElement("nvCorrespondenceName")> _
    Public Property nvCorrespondenceName As String
        Get
            Return _nvCorrespondenceName
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceName = value
        End Set
    End Property

    ''' <summary>
    ''' The five address lines and the post code are independent strings. No code here checks
    ''' whether they are present or in order.
    ''' </summary>
    <XmlElement("nvCorrespondenceAddr1")> _
    Public Property nvCorrespondenceAddr1 As String
        Get
            Return _nvCorrespondenceAddr1
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr1 = value
        End Set
    End Property

    <XmlElement("nvCorrespondenceAddr2")> _
    Public Property nvCorrespondenceAddr2 As String
        Get
            Return _nvCorrespondenceAddr2
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr2 = value
        End Set
    End Property

    <XmlElement("nvCorrespondenceAddr3")> _
    Public Property nvCorrespondenceAddr3 As String
        Get
            Return _nvCorrespondenceAddr3
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr3 = value
        End Set
    End Property

    <XmlElement("nvCorrespondenceAddr4")> _
    Public Property nvCorrespondenceAddr4 As String
        Get
            Return _nvCorrespondenceAddr4
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr4 = value
        End Set
    End Property

    <XmlElement("nvCorrespondenceAddr5")> _
    Public Property nvCorrespondenceAddr5 As String
        Get
            Return _nvCorrespondenceAddr5
        End Get
        Set(ByVal value As String)
            _nvCorrespondenceAddr5 = value
        End Set
    End Property

    <XmlElement("nvCorrespondencePostCode")> _
    Public Property nvCorrespondencePostCode As String
        Get
            Return _nvCorrespondencePostCode
        End Get
        Set(ByVal value As String)
            _nvCorrespondencePostCode = value
        End Set
    End Property

    <XmlElement("nvSignatoryName")> _
    Public Property nvSignatoryName As String
        Get
            Return _nvSignatoryName
        End Get
        Set(ByVal value As String)
            _nvSignatoryName = value
        End Set
    End Property

    <XmlElement("nvSignatoryTitle")> _
    Public Property nvSignatoryTitle As String
        Get
            Return _nvSignatoryTitle
        End Get
        Set(ByVal value As String)
            _nvSignatoryTitle = value
        End Set
    End Property

    <XmlElement("nvSignatoryPhoneNumber")> _
    Public Property nvSignatoryPhoneNumber As String
        Get
            Return _nvSignatoryPhoneNumber
        End Get
        Set(ByVal value As String)
            _nvSignatoryPhoneNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other Integer properties, intReasonID reads as 0 when the element is absent, so 0
    ''' cannot be told apart from an omitted value.
    ''' </summary>
    <XmlElement("intReasonID")> _
    Public Property intReasonID As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    <XmlElement("intAssignedTo")> _
    Public Property intAssignedTo As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intAssignedTo = value
        End Set
    End Property

    <XmlElement("nvOperation")> _
    Public Property nvOperation As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal value As String)
            _nvOperation = value
        End Set
    End Property

    ''' <summary>
    ''' nvEventDateTime is passed through as text with no parsing or format check in this class.
    ''' </summary>
    <XmlElement("nvEventDateTime")> _
    Public Property nvEventDateTime As String
        Get
            Return _nvEventDateTime
        End Get
        Set(ByVal value As String)
            _nvEventDateTime = value
        End Set
    End Property
End Class

''' <summary>
''' Class which represents Response object for Permit Letter Out Action.
''' </summary>
<XmlRoot("PermitletterOutResponseInfo")> _
Public Class PermitletterOutResponseInfo
    ''' <summary>
    ''' Both fields are Nothing until addToMailMerge fills them, either from the business object or
    ''' from a caught exception.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    ''' <summary>
    ''' ErrorCode is a string, not a number, so it can carry both Err.Number text and whatever code
    ''' the business object supplies.
    ''' </summary>
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
