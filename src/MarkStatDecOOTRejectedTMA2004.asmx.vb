Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebServiceAttribute(Namespace:="http://www.ticketing.example/", Description:="This web service contains the functions for Mark Stat Dec OOT Rejected TMA 2004 operation.")> _
Public Class MarkStatDecOOTRejectedTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Unlike the fine-number method, this one keeps its own response object and copies only
    ''' ErrorCode and ErrorMessage out of the business object's response. Nothing else that response
    ''' may hold reaches the caller.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Dec OOT Rejected TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function cc(ByVal objRequest As MarkStatDecOOTRejectedTMA2004RequestInfo) As MarkStatDecOOTRejectedTMA2004ResponseInfo
        Dim objResponse As New MarkStatDecOOTRejectedTMA2004ResponseInfo
        ' A fresh business object is built on every call, so no state carries over between
        ' requests.
        With New torriZa.BO.BO_TicketTMA2004()
            ' This assignment sits before Try, so an exception raised while setting the request is
            ' not converted into an ErrorCode.
            .MarkStatDecOOTRejectedTMA2004RequestInfo = objRequest
            Try
                .MarkStatDecOOTRejectedTMA2004()
                ' Both values are read from the business object's response after the operation
                ' returns. If that response property is Nothing, the read throws and the catch
                ' below reports it.
                objResponse.ErrorCode = .MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = .MarkStatDecOOTRejectedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' The catch overwrites anything already copied. It reports the VB error number as
                ' text (error 5 becomes "5") together with the exception message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        Return objResponse
    End Function
End Class

''' <summary>
''' Carries six inputs for the ticket operation. Absent integer elements deserialize as 0, an absent
''' dtEventDateTime as DateTime.MinValue, and absent notes as Nothing.
''' </summary>
<Serialization.XmlRoot("MarkStatDecOOTRejectedTMA2004RequestInfo")> _
Public Class MarkStatDecOOTRejectedTMA2004RequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer

    ''' <summary>
    ''' The element name ends in a lower-case "d", unlike the backing field. XML names are
    ''' case-sensitive, so callers must send intAttendantId exactly; an element spelled otherwise is
    ''' ignored and the value stays 0.
    ''' </summary>
    <Serialization.XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    <Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    <Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

End Class

''' <summary>
''' There is no constructor, so both fields are Nothing until cc assigns them. cc assigns both on
''' the success path and the failure path, but on success they take whatever the business object
''' returned, which may itself be Nothing.
''' </summary>
<Serialization.XmlRoot("MarkStatDecOOTRejectedTMA2004ResponseInfo")> _
Public Class MarkStatDecOOTRejectedTMA2004ResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
