' Exposes a SOAP operation that reissues a permit through BO_Permit and defines its XML request
' and response shapes. The request is attached to the business object, its ReissuePermit method
' runs, and the business object's own response instance is returned to the caller. When the call
' throws, the response created at the start is returned instead, holding the VB error number and
' the exception message. The request type carries permit, vehicle, stage, charge and event values,
' each under an XmlElement name equal to its property name.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' This web service contains the function to Reissue Permit.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.parkingservice.example/", Description:="This web service contains the function to Reissue Permit.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ReissuePermit
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object who contains all values need to Reissue Permit,In return it will send ResponseInfo class object which will tell
    ''' whether an operation is successfull ,if not it will return errorCode and errorMessage.
    ''' </summary>
    ''' <param name="objRequest">Takes ReissuePermitRequestInfo class object</param>
    ''' <returns>Returns ReissuePermitResponseInfo</returns>
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to Reissue Permit,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function ReissuePermit(ByVal objRequest As ReissuePermitRequestInfo) As ReissuePermitResponseInfo

        ' Fallback object used only when ReissuePermit throws; its constructor sets both fields to
        ' empty strings.
        Dim objResponse As New ReissuePermitResponseInfo()
        Dim objBO As New BO_Permit()
        With objBO
            ' The reissue call takes no arguments, so the request reaches BO_Permit only through
            ' this property and must be assigned first.
            .ReissuePermitRequestInfo = objRequest

            Try
                .ReissuePermit()
                ' Returns the business object's response instance itself, not a copy of its fields
                ' as PrintJobMonitor does.
                objResponse = objBO.ReissuePermitResponseInfo
            Catch ex As Exception
                ' Reached only if ReissuePermit throws, so the assignment above has not run;
                ' Err.Number is stored as text in ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With

        objBO = Nothing
        Return objResponse

    End Function

End Class

<System.Xml.Serialization.XmlRoot("ReissuePermitResponseInfo")>
Public Class ReissuePermitResponseInfo
    ''' <summary>
    ''' ErrorCode is text, so numeric error numbers from the Catch branch are carried in their
    ''' string form.
    ''' </summary>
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

    ''' <summary>
    ''' An instance whose fields are never assigned still serializes both elements, as empty values.
    ''' </summary>
    Public Sub New()

        ErrorCode = ""
        ErrorMessage = ""

    End Sub
End Class

<System.Xml.Serialization.XmlRoot("ReissuePermitRequestInfo")>
Public Class ReissuePermitRequestInfo

    Private _intAttendantID As Integer
    ''' <summary>
    ''' Element names in this class match the property names exactly, casing included. So
    ''' intAttendantID here differs from intAttendantId in AppealPostponementRequestRequestInfo.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    Private _intPermitID As Integer
    <System.Xml.Serialization.XmlElement("intPermitID")>
    Public Property intPermitID() As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal Value As Integer)
            _intPermitID = Value
        End Set
    End Property

    Private _strReg As String
    <System.Xml.Serialization.XmlElement("strReg")>
    Public Property strReg() As String
        Get
            Return _strReg
        End Get
        Set(ByVal Value As String)
            _strReg = Value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so a missing reissue date can be told apart from a real one; HasValue is False
    ''' until a date is supplied.
    ''' </summary>
    Private _dtReissueDate As Nullable(Of DateTime)
    <System.Xml.Serialization.XmlElement("dtReissueDate")>
    Public Property dtReissueDate() As Nullable(Of DateTime)
        Get
            Return _dtReissueDate
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            _dtReissueDate = Value
        End Set
    End Property

    Private _dtValidUntil As Nullable(Of DateTime)
    ''' <summary>
    ''' Stored as Nullable but exposed as a plain DateTime. GetValueOrDefault returns
    ''' DateTime.MinValue when nothing was set, and every assignment, including MinValue, makes the
    ''' stored value non-null.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("dtValidUntil")>
    Public Property dtValidUntil() As DateTime
        Get
            Return _dtValidUntil.GetValueOrDefault()
        End Get
        Set(ByVal Value As DateTime)
            _dtValidUntil = Value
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

    ''' <summary>
    ''' Integer fields stay 0 when their element is absent from the request XML, so 0 cannot be told
    ''' apart from a value that was not sent.
    ''' </summary>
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

    Private _nvStatus As String
    <System.Xml.Serialization.XmlElement("nvStatus")>
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property

    Private _nvDesc As String
    <System.Xml.Serialization.XmlElement("nvDesc")>
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    Private _intEventTypeID As Integer
    <System.Xml.Serialization.XmlElement("intEventTypeID")>
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As Integer)
            _intEventTypeID = Value
        End Set
    End Property

    Private _intEventDescID As Integer
    <System.Xml.Serialization.XmlElement("intEventDescID")>
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As Integer)
            _intEventDescID = Value
        End Set
    End Property

    Private _monPermitReissueCharge As Decimal
    ''' <summary>
    ''' Decimal keeps the charge exact; an element missing from the request leaves it at 0.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("monPermitReissueCharge")>
    Public Property monPermitReissueCharge() As Decimal
        Get
            Return _monPermitReissueCharge
        End Get
        Set(ByVal Value As Decimal)
            _monPermitReissueCharge = Value
        End Set
    End Property

    Private _intStageId As Integer
    <System.Xml.Serialization.XmlElement("intStageId")>
    Public Property intStageId() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property

    Private _nvMake As String
    <System.Xml.Serialization.XmlElement("nvMake")>
    Public Property nvMake() As String
        Get
            Return _nvMake
        End Get
        Set(ByVal Value As String)
            _nvMake = Value
        End Set
    End Property

    Private _nvModel As String
    <System.Xml.Serialization.XmlElement("nvModel")>
    Public Property nvModel() As String
        Get
            Return _nvModel
        End Get
        Set(ByVal Value As String)
            _nvModel = Value
        End Set
    End Property

    Private _nvColour As String
    <System.Xml.Serialization.XmlElement("nvColour")>
    Public Property nvColour() As String
        Get
            Return _nvColour
        End Get
        Set(ByVal Value As String)
            _nvColour = Value
        End Set
    End Property

    Private _nvTypeName As String
    <System.Xml.Serialization.XmlElement("nvTypeName")>
    Public Property nvTypeName() As String
        Get
            Return _nvTypeName
        End Get
        Set(ByVal Value As String)
            _nvTypeName = Value
        End Set
    End Property

    Private _strVehicleDetails As String
    ''' <summary>
    ''' A single string kept alongside the separate make, model, colour and type name fields; this
    ''' class does not link or derive them from one another.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("strVehicleDetails")>
    Public Property strVehicleDetails() As String
        Get
            Return _strVehicleDetails
        End Get
        Set(ByVal Value As String)
            _strVehicleDetails = Value
        End Set
    End Property

    Private _intNoOfVehiclesAdded As Integer
    <System.Xml.Serialization.XmlElement("intNoOfVehiclesAdded")>
    Public Property intNoOfVehiclesAdded() As Integer
        Get
            Return _intNoOfVehiclesAdded
        End Get
        Set(ByVal Value As Integer)
            _intNoOfVehiclesAdded = Value
        End Set
    End Property

    Private _IsAutoRenew As Boolean
    ''' <summary>
    ''' Booleans stay False when their element is absent, as with IsAutoRenew and boolIsSaveStage.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("IsAutoRenew")>
    Public Property IsAutoRenew() As Boolean
        Get
            Return _IsAutoRenew
        End Get
        Set(ByVal Value As Boolean)
            _IsAutoRenew = Value
        End Set
    End Property

    Private _intNewStageID As Integer
    <System.Xml.Serialization.XmlElement("intNewStageID")>
    Public Property intNewStageID() As Integer
        Get
            Return _intNewStageID
        End Get
        Set(ByVal Value As Integer)
            _intNewStageID = Value
        End Set
    End Property

    Private _boolIsSaveStage As Boolean
    <System.Xml.Serialization.XmlElement("boolIsSaveStage")>
    Public Property boolIsSaveStage() As Boolean
        Get
            Return _boolIsSaveStage
        End Get
        Set(ByVal Value As Boolean)
            _boolIsSaveStage = Value
        End Set
    End Property

    Private _strEmissionBands As String
    ''' <summary>
    ''' Arrives as one string; this class neither splits nor checks it.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("strEmissionBands")>
    Public Property strEmissionBands() As String
        Get
            Return _strEmissionBands
        End Get
        Set(ByVal Value As String)
            _strEmissionBands = Value
        End Set
    End Property

    Private _nvLocaleID As String
    ''' <summary>
    ''' Passed through as text; no format check happens in this class.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property

    Private _intPermitZoneID As Integer
    <System.Xml.Serialization.XmlElement("intPermitZoneID")>
    Public Property intPermitZoneID() As Integer
        Get
            Return _intPermitZoneID
        End Get
        Set(ByVal Value As Integer)
            _intPermitZoneID = Value
        End Set
    End Property

    Private _intLocationID As Integer
    ''' <summary>
    ''' The element name intLocationId has a lower-case d while the field uses ID. XML matching is
    ''' case-sensitive, so clients must send intLocationId.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intLocationId")>
    Public Property intLocationId() As Integer
        Get
            Return _intLocationID
        End Get
        Set(ByVal Value As Integer)
            _intLocationID = Value
        End Set
    End Property

    Private _intOperationID As Integer
    <System.Xml.Serialization.XmlElement("intOperationID")>
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal Value As Integer)
            _intOperationID = Value
        End Set
    End Property


End Class
