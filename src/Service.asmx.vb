' Exposes a SOAP operation that files an appeal postponement request for a ticket through
' BO_Ticket. It also declares the XML types used by that operation and by a separate
' rejected-representation response. The request is assigned to the business object, its
' AppealPostponementRequest method runs, and the resulting code and message are copied into a
' fresh response. On an exception the VB error number and message are returned instead. Response
' types here have no constructor, so their fields stay Nothing until set.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' This web service contains the functions for Appeal Postponement operation.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.parkingservice.example/", Description:="This web service contains the functions for Appeal Postponement operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AppealPostponementRequest
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to Appeal Postponement Request for the ticket. In return it will return ResponseInfo class object
    ''' which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    ''' <param name="objRequest">Takes AppealPostponementRequestRequestInfo class object</param>
    ''' <returns>Returns AppealPostponementRequestResponseInfo</returns>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Appeal Postponement Request for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function AppealPostponementRequest(objRequest As AppealPostponementRequestRequestInfo) As AppealPostponementRequestResponseInfo
        ' A separate instance from the one inside BO_Ticket. Only its two fields are filled: from
        ' the business object on success and from the exception on failure.
        Dim objResponse As New AppealPostponementRequestResponseInfo()
        Dim objBO As New BO_Ticket()
        With objBO
            ' AppealPostponementRequest takes no arguments, so this property is the only route by
            ' which the request passes from this method and must be set before the call.
            .AppealPostponementRequestRequestInfo = objRequest
            Try
                .AppealPostponementRequest()
                objResponse.ErrorCode = objBO.AppealPostponementRequestResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBO.AppealPostponementRequestResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number, the VB runtime error number for the caught exception, is stored as
                ' text.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With

        objBO = Nothing
        Return objResponse
    End Function
End Class

<XmlRoot("MarkInformalRepresentationRejectedTMA2004ResponseInfo")> _
Public Class MarkInformalRepresentationRejectedTMA2004ResponseInfo

    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(value As String)
            Me._ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set(value As String)
            Me._ErrorMessage = value
        End Set
    End Property
End Class


<System.Xml.Serialization.XmlRoot("AppealPostponementRequestRequestInfo")>
Public Class AppealPostponementRequestRequestInfo
    Private _intAttendantID As Integer
    ''' <summary>
    ''' The element is spelled intAttendantId with a lower-case d; XmlSerializer matches case
    ''' exactly.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    Private _intTicketID As Integer
    <System.Xml.Serialization.XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    ''' <summary>
    ''' The stage is held as a String while the property is Integer, so VB converts on every get and
    ''' set. For example, a value of 3 is stored as the text 3 and read back as the integer 3.
    ''' </summary>
    Private _intStageID As String
    <System.Xml.Serialization.XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    Private _dtEventDateTime As DateTime
    ''' <summary>
    ''' A non-nullable DateTime, so if the element is missing it stays at DateTime.MinValue.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    Private _strNotes As String
    <System.Xml.Serialization.XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    Private _intReasonID As Integer
    <System.Xml.Serialization.XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
End Class

<System.Xml.Serialization.XmlRoot("AppealPostponementRequestResponseInfo")>
Public Class AppealPostponementRequestResponseInfo

    Private _ErrorCode As String
    <System.Xml.Serialization.XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(ByVal value As String)
            Me._ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <System.Xml.Serialization.XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set(ByVal value As String)
            Me._ErrorMessage = value
        End Set
    End Property
End Class
