' Exposes an ASMX web method that records a vehicle's acceptance at a pound by passing the
' caller's request to BO_Ticket and returning its error code and message.
' VehicleAcceptedAtPoundRequestInfo carries the pound, bay, ticket, stage and event details, each
' property mapped to an XML element of the same name. VehicleAcceptedAtPoundResponseInfo carries
' only the error code and message. The web method sets the request on the ticket object, runs the
' action, then copies the ticket's response. Any exception instead yields the Visual Basic error
' number and the exception text.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web

'===========================================================================================================
' This web service contains the functions(web method) to record a vehicle accepted at the pound
'===========================================================================================================
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to add Witness.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class VehicleAcceptedAtPound
    Inherits System.Web.Services.WebService

    ' =============================================================================================
    ' Function	 : VehicleAcceptedAtPound
    ' Purpose	 : This web method records a vehicle accepted at the pound
    ' Inputs	 : vehicleAcceptedAtPoundRequestInfo
    ' Returns	 : vehicleAcceptedAtPoundResponseInfo
    ' Dated    : 23 Dec 2019    
    ' ==============================================================================================
    <System.Web.Services.WebMethod(Description:="Receives RequestInfo class object which contains required information for add Witness Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function VehicleAcceptedAtPound(ByVal objRequest As VehicleAcceptedAtPoundRequestInfo) As VehicleAcceptedAtPoundResponseInfo

        ' Created before the Try, so both the success path and the exception path have an object
        ' to fill and return.
        Dim objVehicleAcceptedAtPoundResponse As New VehicleAcceptedAtPoundResponseInfo() ' Created response object
        Dim objTicket As torriZa.BO.BO_Ticket = New torriZa.BO.BO_Ticket()

        With objTicket

            ' Visual Basic names are case-insensitive, so this lower-case spelling binds to the
            ' ticket's request property whatever its declared casing.
            .vehicleAcceptedAtPoundRequestInfo = objRequest

            Try

                ' Exceptions from the action, or from copying its response, are caught below. One
                ' thrown by the BO_Ticket constructor is not caught, because construction happens
                ' before the Try and would reach the SOAP caller.
                .VehicleAcceptedAtPound()

                objVehicleAcceptedAtPoundResponse.ErrorCode = objTicket.vehicleAcceptedAtPoundResponseInfo.ErrorCode
                objVehicleAcceptedAtPoundResponse.ErrorMessage = objTicket.vehicleAcceptedAtPoundResponseInfo.ErrorMessage

            Catch ex As Exception

                ' ErrorCode is a String, so the integer error number is stored as text; for
                ' example, 5 becomes "5".
                objVehicleAcceptedAtPoundResponse.ErrorCode = Err.Number
                objVehicleAcceptedAtPoundResponse.ErrorMessage = ex.Message

            End Try
        End With

        ' Clearing the variable only drops this reference; Dispose is not called on the ticket
        ' object here.
        objTicket = Nothing

        Return objVehicleAcceptedAtPoundResponse

    End Function

End Class

'=================================================================================
'Creates an class member for Request to be done
'VehicleAcceptedAtPoundRequestInfo for method VehicleAcceptedAtPound
'Scope : VehicleAcceptedAtPoundRequestInfo and its Properties
'Created : 23 Dec 2019
'====================================================================================

<XmlRoot("VehicleAcceptedAtPoundRequestInfo")> _
Public Class VehicleAcceptedAtPoundRequestInfo

    ''' <summary>
    ''' The backing fields for this property and intPoundID are declared at the end of the class,
    ''' which Visual Basic allows.
    ''' </summary>
    <XmlElement("nvBayNumber")> _
    Public Property nvBayNumber() As String
        Get
            Return _nvBayNumber
        End Get
        Set(ByVal value As String)
            _nvBayNumber = value
        End Set
    End Property

    <XmlElement("intPoundID")> _
    Public Property intPoundID() As Integer
        Get
            Return _intPoundID
        End Get
        Set(ByVal value As Integer)
            _intPoundID = value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    Private _intTicketID As Integer
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    ''' <summary>
    ''' The field is a String behind an Integer property, so each set converts the number to text
    ''' and each get converts it back: setting 7 stores "7" and reading returns 7.
    ''' </summary>
    Private _intStageID As String
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property
    Private _nvStatus As String
    <XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal value As String)
            _nvStatus = value
        End Set
    End Property
    Private _nvDesc As String
    <XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal value As String)
            _nvDesc = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other Integer and Boolean members, this keeps 0 or False when the incoming XML
    ''' omits its element, because the serializer only assigns the elements it finds.
    ''' </summary>
    Private _intEventTypeID As Integer
    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property
    Private _intEventDescID As Integer
    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property

    Private _intNextStageID As Integer
    <XmlElement("intNextStageID")> _
    Public Property intNextStageID() As Integer
        Get
            Return _intNextStageID
        End Get
        Set(ByVal value As Integer)
            _intNextStageID = value
        End Set
    End Property

    Private _bitSaveStageID As Boolean
    <XmlElement("bitSaveStageID")> _
    Public Property bitSaveStageID() As Boolean
        Get
            Return _bitSaveStageID
        End Get
        Set(ByVal value As Boolean)
            _bitSaveStageID = value
        End Set
    End Property

    Private _bitPayment As Boolean
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property

    Private _intOperationId As Integer
    <XmlElement("intOperationId")> _
    Public Property intOperationId() As Integer
        Get
            Return _intOperationId
        End Get
        Set(ByVal value As Integer)
            _intOperationId = value
        End Set
    End Property

    Private _nvLocaleID As String
    <XmlElement("nvLocaleID")> _
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    Private _nvOperation As String
    <XmlElement("nvOperation")> _
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal value As String)
            _nvOperation = value
        End Set
    End Property

    Private _intNextClampRemStage As Integer
    <XmlElement("intNextClampRemStage")> _
    Public Property intNextClampRemStage() As Integer
        Get
            Return _intNextClampRemStage
        End Get
        Set(ByVal value As Integer)
            _intNextClampRemStage = value
        End Set
    End Property

    ''' <summary>
    ''' A DateTime cannot be Nothing, so an omitted element leaves DateTime.MinValue.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' String members such as this one stay Nothing when their element is absent.
    ''' </summary>
    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
     Private _intReasonID As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
	
    Private _intPoundID As Integer

    Private _nvBayNumber As String
End Class

'=================================================================================
'Creates an class member for ResponseInfo for to be received
'VehicleAcceptedAtPoundResponseInfo for method VehicleAcceptedAtPound
'Scope : VehicleAcceptedAtPoundResponseInfo and its Properties
'Created : 04 Feb 2019
' Modified : 23 Dec 2019
'====================================================================================

<XmlRoot("VehicleAcceptedAtPoundResponseInfo")> _
Public Class VehicleAcceptedAtPoundResponseInfo
    ''' <summary>
    ''' Starts as Nothing. The web method fills it from the ticket's response on success, or from
    ''' Err.Number when an exception is caught.
    ''' </summary>
    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    ''' <summary>
    ''' Holds either the ticket's message or the caught exception's Message, never both.
    ''' </summary>
    Private _ErrorMessage As String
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
