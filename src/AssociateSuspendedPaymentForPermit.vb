Imports torriZa.BO
Imports System.Web.Services
Imports System.Xml.Serialization

#Region "RequestResponse"
''' <summary>
''' Flat XML message for the suspended-payment operation on a permit: permit, attendant, assignee,
''' suspense and stage IDs, the entered amount, event type and two event descriptions, status,
''' operation, next stage and flags. No checks happen here; omitted numbers and flags arrive as 0 or
''' False, omitted strings as Nothing.
''' </summary>
<XmlRoot("AssociateSuspendedPaymentForPermitRequestInfo")> _
Public Class AssociateSuspendedPaymentForPermitRequestInfo

    Private _intAttendantID As Integer
    Private _intPermitID As Integer
    Private _intUserAssignedTo As Integer
    ''' <summary>
    ''' Stored as text and converted on each access by intStageID below.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _intSuspenseID As Integer
    ''' <summary>
    ''' Double, unlike the Decimal money fields in the stage request: binary floating point, so an
    ''' amount like 0.1 is held only approximately.
    ''' </summary>
    Private _mon_AmountEntered As Double
    Private _intSourceType As Integer
    Private _bitPayment As Boolean
    Private _strDescCol As String
    Private _intEventDescID As Integer
    ''' <summary>
    ''' A second event description ID sits beside intEventDescID; both are plain Integers, 0 when
    ''' omitted.
    ''' </summary>
    Private _intSecondEventDescID As Integer
    Private _intEventTypeID As Integer
    Private _intOperationID As Integer
    Private _strStatus As String
    ''' <summary>
    ''' Element names differ from the similar fields of SetPCNToAlternateStageRequestInfo
    ''' (isSaveStage against bitSaveStageID, intNextStage against intNextStageID), so a client
    ''' cannot reuse one message shape for the other.
    ''' </summary>
    Private _isSaveStage As Boolean
    Private _intNextStage As Integer

    ''' <summary>
    ''' intAttendantId with a lower-case d, matching the stage request but not
    ''' AddContactRequestInfo.
    ''' </summary>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <XmlElement("intPermitID")> _
    Public Property intPermitID() As Integer
        Get
            Return _intPermitID
        End Get
        Set(value As Integer)
            _intPermitID = value
        End Set
    End Property

    <XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(value As Integer)
            _intUserAssignedTo = value
        End Set
    End Property

    ''' <summary>
    ''' Setting 12 stores "12" and reading returns 12; an unset field is Nothing and reads as 0.
    ''' </summary>
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return CType(_intStageID, Integer)
        End Get
        Set(value As Integer)
            _intStageID = CType(value, String)
        End Set
    End Property
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(value As String)
            _strNotes = value
        End Set
    End Property
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(value As Integer)
            _intReasonID = value
        End Set
    End Property
    <XmlElement("intSuspenseID")> _
    Public Property intSuspenseID() As Integer
        Get
            Return _intSuspenseID
        End Get
        Set(value As Integer)
            _intSuspenseID = value
        End Set
    End Property
    ''' <summary>
    ''' Serialized as xs:double with no rounding to two places here, so a sent 10.005 is kept as the
    ''' nearest Double.
    ''' </summary>
    <XmlElement("mon_AmountEntered")> _
    Public Property mon_AmountEntered() As Double
        Get
            Return _mon_AmountEntered
        End Get
        Set(value As Double)
            _mon_AmountEntered = value
        End Set
    End Property
    <XmlElement("intSourceType")> _
    Public Property intSourceType() As Integer
        Get
            Return _intSourceType
        End Get
        Set(value As Integer)
            _intSourceType = value
        End Set
    End Property
    <XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(value As Boolean)
            _bitPayment = value
        End Set
    End Property
    <XmlElement("strDescCol")> _
    Public Property strDescCol() As String
        Get
            Return _strDescCol
        End Get
        Set(value As String)
            _strDescCol = value
        End Set
    End Property
    <XmlElement("intEventDescID")> _
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(value As Integer)
            _intEventDescID = value
        End Set
    End Property
    <XmlElement("intSecondEventDescID")> _
    Public Property intSecondEventDescID() As Integer
        Get
            Return _intSecondEventDescID
        End Get
        Set(value As Integer)
            _intSecondEventDescID = value
        End Set
    End Property
    <XmlElement("intEventTypeID")> _
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Spelled intOperationID here but intOperationId in the stage request; element names are
    ''' case-sensitive.
    ''' </summary>
    <XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(value As Integer)
            _intOperationID = value
        End Set
    End Property
    <XmlElement("isSaveStage")> _
    Public Property isSaveStage() As Boolean
        Get
            Return _isSaveStage
        End Get
        Set(value As Boolean)
            _isSaveStage = value
        End Set
    End Property
    <XmlElement("intNextStage")> _
    Public Property intNextStage() As Integer
        Get
            Return _intNextStage
        End Get
        Set(value As Integer)
            _intNextStage = value
        End Set
    End Property
    ''' <summary>
    ''' Status is free text with no allowed-value check here.
    ''' </summary>
    <XmlElement("strStatus")> _
    Public Property strStatus() As String
        Get
            Return _strStatus
        End Get
        Set(value As String)
            _strStatus = value
        End Set
    End Property
End Class

''' <summary>
''' Same two-string outcome shape as the stage response; as a separate type it has its own root
''' element name.
''' </summary>
<XmlRoot("AssociateSuspendedPaymentForPermitResponseInfo")> _
Public Class AssociateSuspendedPaymentForPermitResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
#End Region

''' <summary>
''' Exposes one SOAP operation that hands the request to BO_Permit, runs it, and copies either its
''' reported outcome or a caught exception into the response.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Associate Suspended Payment on a Permit.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AssociateSuspendedPaymentForPermit
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' The SOAP operation is named SuspendedPayment after this method, not after the class, so
    ''' clients call it by that name.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Associate Suspended Payment Operation on the Permit. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function SuspendedPayment(ByVal objRequest As AssociateSuspendedPaymentForPermitRequestInfo) As AssociateSuspendedPaymentForPermitResponseInfo

        ' Created first so both the success and the Catch paths have an object to fill.
        Dim ObjResponse As New AssociateSuspendedPaymentForPermitResponseInfo
        Dim ObjPermit As New BO_Permit
        With ObjPermit
            ' The request reaches the business object only through this property, so it must be
            ' assigned before the call; being outside the Try, a failure here becomes a SOAP
            ' fault.
            .AssociateSuspendedPaymentForPermitRequestInfo = objRequest
            Try
                .AssociateSuspendedPaymentForPermit()
                ' Copied from the business object's response after the call; if that response were
                ' Nothing the access throws and the Catch fills the fields instead.
                ObjResponse.ErrorCode = ObjPermit.AssociateSuspendedPaymentForPermitResponseInfo.ErrorCode
                ObjResponse.ErrorMessage = ObjPermit.AssociateSuspendedPaymentForPermitResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err is set from the caught exception in a VB Catch block; its Integer number is
                ' stored as text, so 13 becomes "13".
                ObjResponse.ErrorCode = Err.Number()
                ObjResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' Drops only the local reference; ObjResponse holds its own copies of the two strings.
        ObjPermit = Nothing
        Return ObjResponse
    End Function

End Class
