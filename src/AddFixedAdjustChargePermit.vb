' Exposes a SOAP web method that applies a fixed adjust charge to a permit by handing the caller's
' request to torriZa.BO.BO_Permit and copying its outcome back. Control runs one way: the web
' method sets the request on the permit object, calls its AddFixedAdjustChargePermit, then reads
' ErrorCode and ErrorMessage from the permit's own response object into a fresh response. The
' request class is a plain XML-serialized holder whose element names match its property names. The
' response class carries only an error code and message, both starting as empty strings.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.Web.Services.WebService(Namespace:="http://www.parkingservices.example/", _
Description:="This web service contains the function to Fix Adjust Charge For Permit  for selected ticket.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AddFixedAdjustChargePermit
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The result comes back through the permit object's AddFixedAdjustChargePermitResponseInfo
    ''' rather than a return value, so the request must be assigned before the call and the outcome
    ''' read after it. Exceptions raised by the call or by the read-back are caught and reported in
    ''' the response instead of reaching the SOAP caller.
    ''' </summary>
    <WebMethod(Description:="Add Fixed Adjust Charge  Web service method for selected Permit , that Receives RequestInfo class object who contains required information to assign ticket,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function AddFixedAdjustChargePermit(ByVal objRequest As AddFixedAdjustChargePermitRequestInfo) As AddFixedAdjustChargePermitResponseInfo

        Dim objResponse As AddFixedAdjustChargePermitResponseInfo
        Dim objPermit As torriZa.BO.BO_Permit

        objResponse = New AddFixedAdjustChargePermitResponseInfo()

        objPermit = New torriZa.BO.BO_Permit

        With objPermit
            ' This assignment and the permit construction sit outside the Try, so an exception
            ' from either one is not converted into an error code.
            .AddFixedAdjustChargePermitRequestInfo = objRequest
            Try

                ' If the permit object's response object is Nothing after this call, the next line
                ' throws and the Catch reports that exception instead.
                .AddFixedAdjustChargePermit()
                objResponse.ErrorCode = objPermit.AddFixedAdjustChargePermitResponseInfo.ErrorCode
                objResponse.ErrorMessage = objPermit.AddFixedAdjustChargePermitResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Err.Number is the number the VB Err object reports for the caught exception,
                ' converted implicitly to String for ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try


        End With
        ' The response holds copied strings, not a reference to the permit object, so clearing
        ' this reference does not affect what is returned.
        objPermit = Nothing
        Return objResponse

    End Function

End Class

<System.Xml.Serialization.XmlRoot("AddFixedAdjustChargePermitResponseInfo")> _
Public Class AddFixedAdjustChargePermitResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <System.Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Starting both fields as empty strings makes XmlSerializer write them as empty elements; a
    ''' Nothing string property would be left out of the XML.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class

''' <summary>
''' XmlSerializer fills these properties from elements with the same names. Any element the caller
''' leaves out keeps the type default: 0 for the Integer, Decimal and Double fields,
''' DateTime.MinValue for the date, and Nothing for the strings.
''' </summary>
<System.Xml.Serialization.XmlRoot("AddFixedAdjustChargePermitRequestInfo")> _
Public Class AddFixedAdjustChargePermitRequestInfo
    Private _intPermitID As Integer
    Private _intAttendantID As Integer
    Private _intStageID As Integer
    Private _dtEventDateTime As DateTime
    Private _monNewBalance As Decimal
    Private _nvStatus As String
    Private _intEventType As Integer
    Private _intEventDesc As Integer
    Private _floatAdjustPercent As Double
    Private _nvLocaleId As String
    Private _nvDesc As String

    <System.Xml.Serialization.XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            nvDesc = _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvLocaleId")> _
    Public Property nvLocaleId() As String
        Get
            nvLocaleId = _nvLocaleId
        End Get
        Set(ByVal Value As String)
            _nvLocaleId = Value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as xs:double, so the value is binary floating point, unlike monNewBalance, which
    ''' keeps exact decimal digits.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("floatAdjustPercent")> _
    Public Property floatAdjustPercent() As Double
        Get
            floatAdjustPercent = _floatAdjustPercent
        End Get
        Set(ByVal Value As Double)
            _floatAdjustPercent = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intEventDesc")> _
    Public Property intEventDesc() As Integer
        Get
            intEventDesc = _intEventDesc
        End Get
        Set(ByVal Value As Integer)
            _intEventDesc = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intEventType")> _
    Public Property intEventType() As Integer
        Get
            intEventType = _intEventType
        End Get
        Set(ByVal Value As Integer)
            _intEventType = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            nvStatus = _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intPermitID")> _
    Public Property intPermitID() As Integer
        Get
            intPermitID = _intPermitID
        End Get
        Set(ByVal Value As Integer)
            _intPermitID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            intAttendantID = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Read and written as xs:dateTime; if the element is absent the value stays DateTime.MinValue.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("monNewBalance")> _
    Public Property monNewBalance() As Decimal
        Get
            monNewBalance = _monNewBalance
        End Get
        Set(ByVal Value As Decimal)
            _monNewBalance = Value
        End Set
    End Property

End Class
