Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports torriZa.Common
Imports System.Xml.Serialization

''' <summary>
''' Each call runs one revoke operation on a fresh BO_Permit and hands back that object's own
''' response, or a filled-in error response when the call throws.
''' </summary>
<WebService(Namespace:="http://www.torriza.example/", Description:="This web service contains the function to Return Scratch Card Books.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class RevokePermitScratchCardBooks
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object who contains all values need to Return Scratch Card Books,In return it will send ResponseInfo class object which will tell whether an operation is 
    ''' successfull ,if not it will return errorCode and errorMessage.
    ''' </summary>
    ''' <param name="objRequest">RevokePermitScratchCardBooksRequestInfo object</param>
    ''' <returns>RevokePermitScratchCardBooksResponseInfo object</returns>
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Return Scratch Card Books,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function RevokePermitScratchCardBooks(ByVal objRequest As RevokePermitScratchCardBooksRequestInfo) As RevokePermitScratchCardBooksResponseInfo
        ' This response, with both fields set to "" by its constructor, is kept only if the revoke
        ' call throws. On success it is replaced by the business object's response.
        Dim objResponse As New RevokePermitScratchCardBooksResponseInfo
        Dim objBO As New torriZa.BO.BO_Permit
        With objBO
            ' The request must be assigned first, because RevokePermitScratchCardBooks takes no
            ' arguments and reads from this property.
            .RevokePermitScratchCardBooksRequestInfo = objRequest
            Try
                .RevokePermitScratchCardBooks()
                ' Unlike the other services, the business object's response object itself is
                ' returned. Whatever it holds, including Nothing if it was never set, goes
                ' straight back to the caller.
                objResponse = objBO.RevokePermitScratchCardBooksResponseInfo
            Catch ex As Exception
                ' Err.Number is an Integer derived from the exception, written as text into the
                ' String ErrorCode; the message text goes alongside it.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBO = Nothing
        ' Exceptions from the revoke call reach the caller in this response, not as a SOAP fault.
        ' A failure constructing BO_Permit, before the Try, would still fault.
        Return objResponse
    End Function

End Class

#Region "Xml Serialization Classes"
#Region "Request Class"
''' <summary>
''' Request Class Holds All parameter values from application ,that is to be passed as parameter in function
''' </summary>
<Xml.Serialization.XmlRootAttribute("RevokePermitScratchCardBooksRequestInfo")> _
Public Class RevokePermitScratchCardBooksRequestInfo
    Private _intAttendantID As Integer
    Private _intScratchCardSaleID As Integer
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _nvStatus As String
    Private _nvDesc As String
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _intStageId As Integer
    Private _intNoOfBooksReturned As Integer
    ''' <summary>
    ''' Nothing in this class ties intNoOfBooksReturned to nvCollectBooksID; each is deserialized
    ''' independently and handed on as sent.
    ''' </summary>
    Private _nvCollectBooksID As String
    Private _bitPayment As Boolean
    ''' <summary>
    ''' Spelled intAttendantID with a capital D, matching the scratch card permit request but not
    ''' the debt and TMA 2004 requests.
    ''' </summary>
    <Xml.Serialization.XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    ''' <summary>
    ''' The Boolean element accepts true, false, 1 or 0. A missing one reads as False.
    ''' </summary>
    <Xml.Serialization.XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
        End Set
    End Property
    <Xml.Serialization.XmlElement("intScratchCardSaleID")> _
    Public Property intScratchCardSaleID() As Integer
        Get
            Return _intScratchCardSaleID
        End Get
        Set(ByVal Value As Integer)
            _intScratchCardSaleID = Value
        End Set
    End Property
    <Xml.Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property
    <Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    <Xml.Serialization.XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property
    <Xml.Serialization.XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property
    <Xml.Serialization.XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property
    <Xml.Serialization.XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property
    ''' <summary>
    ''' The stage here is a plain Integer with no string conversion, so an absent element is simply
    ''' 0.
    ''' </summary>
    <Xml.Serialization.XmlElement("intStageId")> _
    Public Property intStageId() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property
    ''' <summary>
    ''' No lower bound is applied; zero or negative values pass to the business object unchanged.
    ''' </summary>
    <Xml.Serialization.XmlElement("intNoOfBooksReturned")> _
    Public Property intNoOfBooksReturned() As Integer
        Get
            Return _intNoOfBooksReturned
        End Get
        Set(ByVal Value As Integer)
            _intNoOfBooksReturned = Value
        End Set
    End Property
    <Xml.Serialization.XmlElement("nvCollectBooksID")> _
    Public Property nvCollectBooksID() As String
        Get
            Return _nvCollectBooksID
        End Get
        Set(ByVal Value As String)
            _nvCollectBooksID = Value
        End Set
    End Property
End Class
#End Region
''' <summary>
''' Response Class 
''' </summary>
<Xml.Serialization.XmlRootAttribute("RevokePermitScratchCardBooksResponseInfo")> _
Public Class RevokePermitScratchCardBooksResponseInfo
    ''' <summary>
    ''' ErrorCode is text even though the catch path writes the numeric Err.Number into it.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Starting both fields at "" means an untouched field serializes as an empty element instead
    ''' of being left out. It also gives the catch path a ready object to write into.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class
#End Region
