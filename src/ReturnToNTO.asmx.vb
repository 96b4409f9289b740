' Exposes one SOAP web method that performs the Return To NTO step on a ticket by handing the
' request to BO_Ticket. The request class carries the ticket, attendant, stage, event time, owner
' name and address, notes, reason and an extra charge as XML elements. The response carries only
' an error code and message. The method assigns the request, calls BO_Ticket.ReturnToNTO and
' copies the two error fields from the business object's response. Any exception is turned into
' those same two fields.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports torriZa.BO
'' <summary>
'' This class is going to expose various function which will going to provide in terface to trailer to implement Return To NTO operation.
'' </summary>
'' <remarks></remarks>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the functions for Return To NTO operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ReturnToNTO
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' This function will going to expose the function AddUpdateReturnToNTO to insert the details related to Return To NTO.
    ''' </summary>
    ''' <param name="objRequest">It will receive the user details in the form of ReturnToNTORequestInfo object.</param>
    ''' <returns>It will return the ReturnToNTOResponseInfo object, in which we will let know whether the function excetuted successfully or not.If not then what was the error code and error message.</returns>
    ''' <remarks></remarks>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Return To NTO for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function ReturnToNTO(ByVal objRequest As ReturnToNTORequestInfo) As ReturnToNTOResponseInfo
        ' Only the two error strings are copied into this new object; BO_Ticket's own response
        ' object is not returned.
        Dim objResponse As New ReturnToNTOResponseInfo
        Dim objTicket As New BO_Ticket
        ' The request is set before the Try, so the catch covers only the call and the copying of
        ' its result.
        With objTicket
            .ReturnToNTORequestInfo = objRequest
            Try
                .ReturnToNTO()
                ' If BO_Ticket leaves its response object as Nothing, these reads throw, and the
                ' catch reports that exception instead.
                objResponse.ErrorCode = objTicket.ReturnToNTOResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.ReturnToNTOResponseInfo.ErrorMessage
            Catch ex As Exception
                ' As in EditPermit, Err.Number is taken from the caught exception and stored as
                ' text in ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objTicket = Nothing
        Return objResponse
    End Function
End Class

<Xml.Serialization.XmlRoot("ReturnToNTORequestInfo")> _
Public Class ReturnToNTORequestInfo
    ' Declare private member variables
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As Integer
    Private _dtEventDateTime As Date
    Private _nvOwnerName As String
    Private _nvOwnerAddress1 As String
    Private _nvOwnerAddress2 As String
    Private _nvOwnerAddress3 As String
    Private _nvOwnerAddress4 As String
    Private _nvOwnerAddress5 As String
    Private _nvOwnerPostCode As String
    Private _nvOwnerCountry As String
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _monAdditionalCharge As Decimal

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor; declaring it keeps one present if
    ''' other constructors are added.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The element name ends in a lower-case d, and XML names are case sensitive, so a request that
    ''' sends intAttendantID leaves this property at 0.
    ''' </summary>
    <Xml.Serialization.XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' The ticket and stage IDs are plain integers. An omitted one reads as 0, and nothing here
    ''' rejects it.
    ''' </summary>
    <Xml.Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain Date, so an omitted element leaves it at Date.MinValue; the value is read in
    ''' xs:dateTime form.
    ''' </summary>
    <Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    ''' <summary>
    ''' The owner name and the five address lines are free text, and XmlSerializer leaves any
    ''' omitted one as Nothing.
    ''' </summary>
    <Xml.Serialization.XmlElement("nvOwnerName")> _
    Public Property nvOwnerName() As String
        Get
            Return _nvOwnerName
        End Get
        Set(ByVal Value As String)
            _nvOwnerName = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvOwnerAddress1")> _
    Public Property nvOwnerAddress1() As String
        Get
            Return _nvOwnerAddress1
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress1 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvOwnerAddress2")> _
    Public Property nvOwnerAddress2() As String
        Get
            Return _nvOwnerAddress2
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress2 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvOwnerAddress3")> _
    Public Property nvOwnerAddress3() As String
        Get
            Return _nvOwnerAddress3
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress3 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvOwnerAddress4")> _
    Public Property nvOwnerAddress4() As String
        Get
            Return _nvOwnerAddress4
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress4 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvOwnerAddress5")> _
    Public Property nvOwnerAddress5() As String
        Get
            Return _nvOwnerAddress5
        End Get
        Set(ByVal Value As String)
            _nvOwnerAddress5 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvOwnerPostCode")> _
    Public Property nvOwnerPostCode() As String
        Get
            Return _nvOwnerPostCode
        End Get
        Set(ByVal Value As String)
            _nvOwnerPostCode = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvOwnerCountry")> _
    Public Property nvOwnerCountry() As String
        Get
            Return _nvOwnerCountry
        End Get
        Set(ByVal Value As String)
            _nvOwnerCountry = Value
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

    ''' <summary>
    ''' intReasonID is passed on unchecked; a request without it carries 0.
    ''' </summary>
    <Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    ''' <summary>
    ''' Decimal holds money amounts exactly in base 10, unlike the Double used for the permit cost.
    ''' An omitted charge is 0.
    ''' </summary>
    <Xml.Serialization.XmlElement("monAdditionalCharge")> _
    Public Property monAdditionalCharge() As Decimal
        Get
            Return _monAdditionalCharge
        End Get
        Set(ByVal Value As Decimal)
            _monAdditionalCharge = Value
        End Set
    End Property

End Class

<Xml.Serialization.XmlRoot("ReturnToNTOResponseInfo")> _
Public Class ReturnToNTOResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    ''' <summary>
    ''' Unlike EditPermitResponseInfo, this constructor leaves both strings as Nothing. A response
    ''' whose strings BO_Ticket never set is therefore serialized without ErrorCode and ErrorMessage
    ''' elements.
    ''' </summary>
    Public Sub New()

    End Sub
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

End Class
