Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services.Protocols
Imports System
Imports System.Xml.Serialization


<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", _
  Description:="This web service contains the functions to Close Fine.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class CloseFine
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Only the code and message are copied out of the business object's CloseFineResponseInfo, so
    ''' the object returned is always the one created here.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Close Fine. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function CloseFine(ByVal objRequest As CloseFineRequestInfo) As CloseFineResponseInfo
        Dim objCloseFineResponseInfo As New CloseFineResponseInfo
        Dim objBO_Fine As New BO.BO_Fine
        With objBO_Fine
            ' This is set before CloseFine runs because the business object takes its input from
            ' this property, not from an argument.
            .CloseFineRequestInfo = objRequest
            Try
                .CloseFine()
                objCloseFineResponseInfo.ErrorCode = objBO_Fine.CloseFineResponseInfo.ErrorCode
                objCloseFineResponseInfo.ErrorMessage = objBO_Fine.CloseFineResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number reflects the caught exception and is converted implicitly to the
                ' String field.
                objCloseFineResponseInfo.ErrorCode = Err.Number
                objCloseFineResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ' Only the local reference is cleared; the response object built above is what the method
        ' returns.
        objBO_Fine = Nothing
        CloseFine = objCloseFineResponseInfo
    End Function
End Class
''' <summary>
''' Receives RequestInfo object from web service method
''' </summary>
<XmlRoot("CloseFineRequestInfo")>
Public Class CloseFineRequestInfo
    ''' <summary>
    ''' The backing field is _intAttendantID, but the property and element are intAttendantId;
    ''' callers must match the element's casing.
    ''' </summary>
    Private _intAttendantID As Integer
    <XmlElement("intAttendantId")>
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' The fine to close. A missing element leaves 0.
    ''' </summary>
    Private _intFineId As Integer
    <XmlElement("intFineId")>
    Public Property intFineId() As Integer
        Get
            Return _intFineId
        End Get
        Set(ByVal Value As Integer)
            _intFineId = Value
        End Set
    End Property

    Private _intStageID As String
    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    Private _strNotes As String
    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property
    ''' <summary>
    ''' Reason, event type and event description IDs are plain integers that default to 0 when not
    ''' sent.
    ''' </summary>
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

    Private _nvStatus As String
    <XmlElement("nvStatus")>
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property

    Private _nvDesc As String
    <XmlElement("nvDesc")>
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    Private _intEventTypeID As Integer
    <XmlElement("intEventTypeID")>
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property

    Private _intEventDescID As Integer
    <XmlElement("intEventDescID")>
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property

    ''' <summary>
    ''' The next stage ID and the bitSaveStageID flag travel together. A missing flag deserializes
    ''' as False and a missing stage ID as 0.
    ''' </summary>
    Private _intNextStageID As Integer
    <XmlElement("intNextStageID")>
    Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal Value As Integer)
            _intNextStageID = Value
        End Set
    End Property

    Private _bitSaveStageID As Boolean
    <XmlElement("bitSaveStageID")>
    Public Property bitSaveStageID() As Boolean
        Get
            Return _bitSaveStageID
        End Get
        Set(ByVal Value As Boolean)
            _bitSaveStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' The operation ID is an integer passed through unchanged to the business object.
    ''' </summary>
    Private _intOperationId As Integer
    <XmlElement("intOperationId")>
    Public Property intOperationId() As Integer
        Get
            Return _intOperationId
        End Get
        Set(ByVal Value As Integer)
            _intOperationId = Value
        End Set
    End Property

    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
End Class

''' <summary>
''' Returns ResponseInfo object to web service method
''' </summary>
<XmlRoot("CloseFineResponseInfo")>
Public Class CloseFineResponseInfo
    ''' <summary>
    ''' With no constructor, ErrorCode and ErrorMessage stay Nothing until set. The web method sets
    ''' both on its success path and on its exception path.
    ''' </summary>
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
