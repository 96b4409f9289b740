' Exposes a SOAP web method that removes photos through BO.BO_Ticket and returns a response with
' an error code and message. Unlike the other ticket actions here, on success it returns the
' business object's RemovePhotoResponseInfo object itself instead of copying its fields. On an
' exception, the locally created response, which starts with empty strings, is filled from the Err
' object and the exception message. The request class declares all its backing fields together at
' the top and exposes each one through an XmlElement property.
Imports System.Web.Services
Imports System.ComponentModel
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", _
  Description:="This web service contains the function to Remove Photo.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class RemovePhoto
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The request is assigned before RemovePhoto runs, because the business object reads the
    ''' ticket, photo and stage values from that property.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Remove Photo,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function RemovePhoto(ByVal objRequest As RemovePhotoRequestInfo) As RemovePhotoResponseInfo
        Dim objRemovePhotoResponseInfo As New RemovePhotoResponseInfo
        Dim objBO_Ticket As New BO.BO_Ticket
        With objBO_Ticket
            .RemovephotoRequestInfo = objRequest
            Try
                .RemovePhoto()

                ' This replaces the local response outright, so the instance created above is used
                ' only when RemovePhoto throws.
                objRemovePhotoResponseInfo = objBO_Ticket.RemovePhotoResponseInfo
            Catch ex As Exception
                ' If RemovePhoto throws, this line is reached with the original response object,
                ' so its empty defaults are overwritten with the error number and message.
                objRemovePhotoResponseInfo.ErrorCode = Err.Number
                objRemovePhotoResponseInfo.ErrorMessage = ex.Message
            End Try

        End With

        ' Only the reference is cleared; whichever response object was chosen above is still
        ' returned.
        objBO_Ticket = Nothing

        RemovePhoto = objRemovePhotoResponseInfo
    End Function

End Class

''' <summary>
'''This class contain the information send to web service method
''' </summary>
<XmlRoot("RenewPermitResponseInfo")> _
Public Class RemovePhotoResponseInfo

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

    ''' <summary>
    ''' Both fields start as empty strings, so the exception path and any unset field still
    ''' serialize as empty elements.
    ''' </summary>
    Public Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub
End Class

''' <summary>
'''This class contain the information Received from web service method
''' </summary>
<XmlRoot("RemovePhotoRequestInfo")> _
Public Class RemovePhotoRequestInfo

    ''' <summary>
    ''' XmlSerializer works through the public properties below, so these private fields take part
    ''' only through their matching properties.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _intReasonID As Integer
    ''' <summary>
    ''' This field is Nullable, unlike the event date fields of the other requests, so the request
    ''' can carry no date at all; HasValue shows whether one was sent.
    ''' </summary>
    Private _dtEventDateTime As Nullable(Of DateTime)
    Private _intStageId As Integer
    Private _nvStatus As String
    Private _nvDesc As String
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _nvStatusType As String
    ''' <summary>
    ''' Despite its int prefix this is a String, and the text is passed as it is to the business
    ''' object.
    ''' </summary>
    Private _intAttachePhotoIDs As String
    ''' <summary>
    ''' ImageCount is a separate integer from the photo ID text; nothing in this class checks that
    ''' the two agree.
    ''' </summary>
    Private _ImageCount As Integer
    Private _intOperationId As Integer
    Private _intNextStageID As Integer
    Private _bitSaveStageID As Boolean
    Private _nvLocaleID As String

    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Nullable(Of DateTime)
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property

    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property

    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property

    <XmlElement("intStageId")> _
    Public Property intStageId() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property
    <XmlElement("intAttachePhotoIDs")> _
    Public Property intAttachePhotoIDs() As String
        Get
            Return _intAttachePhotoIDs
        End Get
        Set(ByVal Value As String)
            _intAttachePhotoIDs = Value
        End Set
    End Property
    <XmlElement("ImageCount")> _
    Public Property ImageCount() As Integer
        Get
            Return _ImageCount
        End Get
        Set(ByVal Value As Integer)
            _ImageCount = Value
        End Set
    End Property
    ''' <summary>
    ''' The element is intOperationID while the backing field is _intOperationId; only the element
    ''' name matters to callers.
    ''' </summary>
    <XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return _intOperationId
        End Get
        Set(ByVal Value As Integer)
            _intOperationId = Value
        End Set
    End Property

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
    ''' bitSaveStageID deserializes as False when the element is absent.
    ''' </summary>
    <XmlElement("bitSaveStageID")> _
    Public Property bitSaveStageID() As Boolean
        Get
            Return _bitSaveStageID
        End Get
        Set(ByVal Value As Boolean)
            _bitSaveStageID = Value
        End Set
    End Property
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to create the request during
    ''' deserialization.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
