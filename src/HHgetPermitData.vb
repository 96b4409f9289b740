' Serves a handheld lookup of permits by vehicle registration. The web method passes the request
' to a BO_Permit inside a Using block and returns whatever response object that call builds. If
' the call throws, the method returns a locally built response with code 700 and an empty permit
' list. The XML attributes give the shapes on the wire: Permits is an array element whose items
' are named permit. gracePeriod is exposed as a string with its own fallback rules.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web.Script.Services
Imports System.Collections.Generic
Imports torriZa.BO

<WebService(Namespace:="http://torriza.example/")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class HHgetPermitData
    Inherits WebService
    <WebMethod()>
    Public Function HHGetPermitByReg(ByVal objRequest As HHGetPermitByRegRequest) As HHGetPermitByRegResponse
        ' A fallback object: it is returned only when the business call throws, because a
        ' successful call replaces it.
        Dim objResponse As HHGetPermitByRegResponse = New HHGetPermitByRegResponse()
        ' Using makes sure Dispose runs on BO_Permit whether the lookup succeeds or throws.
        Using objBO_Permit As BO_Permit = New BO_Permit()
            Try
                objResponse = objBO_Permit.HHGetPermitByReg(objRequest)
            Catch ex As Exception
                ' ResponseCode is a String, so this stores "700". The HHPermitList of this
                ' fallback object stays as the empty list its constructor created.
                objResponse.ResponseCode = 700
                objResponse.ResponseLevel = "ERROR"
                objResponse.ResponseMessage = "Failed to retrieve permit"
            End Try
        End Using

        Return objResponse
    End Function
End Class

<XmlRoot("HHPermit")>
Public Class HHPermit
    <XmlElement("permitNumber")> Public Property permitNumber As String
    <XmlElement("permitType")> Public Property permitType As String
    <XmlElement("dateIssued")> Public Property dateIssued As Date
    <XmlElement("dateValidUntil")> Public Property dateValidUntil As Date
    <XmlElement("stage")> Public Property stage As String
    <XmlElement("stageID")> Public Property stageID As Integer
    <XmlElement("zone")> Public Property zone As String
    <XmlElement("renewalFees")> Public Property renewalFees As Decimal
    <XmlElement("renewable")> Public Property renewable As Boolean
    <XmlElement("processPayment")> Public Property processPayment As Boolean
    ''' <summary>
    ''' A value of -1 means the period was never set; the getter treats any negative value as unset.
    ''' </summary>
    Private _gracePeriod As Integer = -1
    <XmlElement("gracePeriod")> Public Property gracePeriod As String
        Get
            ' Examples: a stored 14 returns "14", while the initial -1 or a parsed "-3" returns
            ' "31".
            If _gracePeriod >= 0 Then
                Return _gracePeriod.ToString()
            Else
                Return "31"
            End If

        End Get
        Set(value As String)
            ' TryParse writes the parsed number straight into the field. For "abc" or Nothing it
            ' fails and the field is set to 31, so the getter then returns "31".
            If Not Integer.TryParse(value, _gracePeriod) Then
                _gracePeriod = 31
            End If
        End Set
    End Property
End Class

<XmlRoot("HHGetPermitByRegRequest")>
Public Class HHGetPermitByRegRequest
    <XmlElement("plateNumber")> Public Property plateNumber As String
    <XmlElement("vehicleCountryID")> Public Property vehicleCountryID As Integer
    <XmlElement("vehicleCategoryID")> Public Property vehicleCategoryID As Integer
    <XmlElement("vehicleTypeID")> Public Property vehicleTypeID As Integer
    <XmlElement("locale")> Public Property locale As String
    <XmlElement("operation")> Public Property operation As String
End Class

<XmlRoot("HHGetPermitByRegResponse")>
Public Class HHGetPermitByRegResponse
    Private _strResponseCode As String
    <XmlElement("response_code")>
    Public Property ResponseCode() As String
        Get
            Return _strResponseCode
        End Get
        Set(ByVal value As String)
            _strResponseCode = value
        End Set
    End Property
    Private _strResponseLevel As String
    <XmlElement("response_level")>
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal value As String)
            _strResponseLevel = value
        End Set
    End Property
    Private _strResponseMessage As String
    <XmlElement("response_message")>
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal value As String)
            _strResponseMessage = value
        End Set
    End Property
    Private _HHpermitList As List(Of HHPermit)
    <XmlArray("Permits")>
    <XmlArrayItem("permit", GetType(HHPermit))>
    Public Property HHPermitList() As List(Of HHPermit)
        Get
            Return _HHpermitList
        End Get
        Set(ByVal value As List(Of HHPermit))
            _HHpermitList = value
        End Set
    End Property

    ''' <summary>
    ''' The list is created here so callers can add permits without a null check, and an empty
    ''' response still serializes an empty Permits element.
    ''' </summary>
    Sub New()
        HHPermitList = New List(Of HHPermit)
    End Sub
End Class
