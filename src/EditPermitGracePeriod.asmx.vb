' Exposes one SOAP web method, cm, that passes an EditPermitGracePeriodRequestInfo to a BO_Permit
' object, calls its AddPermitGracePeriod method, and returns the error code and message that
' object reports. Exceptions from the call are caught and reported with a fixed code plus the
' exception text. The request class stores three numeric values in Integer fields but exposes them
' as String properties, so values are converted between text and number on every set and get.
Imports System.Web.Services
Imports System.Xml.Serialization


''' <summary>
''' add/Edit Permit grace period.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Edit Group.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class EditPermitGracePeriod
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Any failure caught here sets ErrorCode to the literal "111", whatever the exception was. The
    ''' code alone therefore does not separate failure causes; only ErrorMessage does.
    ''' </summary>
    <WebMethod(Description:="EditPermitGracePeriod Web service method to Edit Permit Grace Period details.")>
    Public Function cm(ByVal objRequest As EditPermitGracePeriodRequestInfo) As EditPermitGracePeriodResponseInfo
        Dim objResponse As EditPermitGracePeriodResponseInfo = New EditPermitGracePeriodResponseInfo
        ' Creating the BO_Permit and assigning the request happen before the Try. Exceptions there
        ' propagate to the caller as a SOAP fault instead of an error response.
        Dim objBOEditPermitGracePeriodDetail As torriZa.BO.BO_Permit = New torriZa.BO.BO_Permit
        With objBOEditPermitGracePeriodDetail
            .EditPermitGracePeriodRequestInfo = objRequest
            Try
                .AddPermitGracePeriod()
                ' Copied from the BO_Permit's response object after the call. A Nothing response
                ' object raises NullReferenceException, which the Catch reports with code "111".
                objResponse.ErrorCode = objBOEditPermitGracePeriodDetail.EditPermitGracePeriodResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOEditPermitGracePeriodDetail.EditPermitGracePeriodResponseInfo.ErrorMessage
            Catch ex As Exception
                objResponse.ErrorCode = "111"
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objBOEditPermitGracePeriodDetail = Nothing
        Return objResponse
    End Function

End Class

<XmlRootAttribute("EditPermitGracePeriodRequestInfo")>
Public Class EditPermitGracePeriodRequestInfo

    Private _intAttendantID As Integer
    Private _strDescCol As String
    Private _intEventTypeID As Integer
    Private _intEventDescID As Integer
    Private _intGracePeriod As Integer
    Private _dtEffectiveDate As Date
    Private _nvLocaleID As String
    Private _strStatus As String
    Private _intOrganisationID As Integer
    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    <XmlElement("strDescCol")>
    Public Property strDescCol() As String
        Get
            Return _strDescCol
        End Get
        Set(ByVal Value As String)
            _strDescCol = Value
        End Set
    End Property
    ''' <summary>
    ''' The property is String but the field is Integer. Setting it converts the text implicitly, so
    ''' "12" stores 12, while empty or non-numeric text throws InvalidCastException. That exception
    ''' makes deserialization of the request fail, so cm is never reached. Getting returns the
    ''' stored number as text; an absent element gives "0".
    ''' </summary>
    <XmlElement("intEventTypeID")>
    Public Property intEventTypeID() As String
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal Value As String)
            _intEventTypeID = Value
        End Set
    End Property
    <XmlElement("intEventDescID")>
    Public Property intEventDescID() As String
        Get
            Return _intEventDescID
        End Get
        Set(ByVal Value As String)
            _intEventDescID = Value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same String-over-Integer conversion as intEventTypeID. Text with a fractional part
    ''' is rounded to a whole number by the conversion rather than rejected.
    ''' </summary>
    <XmlElement("intGracePeriod")>
    Public Property intGracePeriod() As String
        Get
            Return _intGracePeriod
        End Get
        Set(ByVal Value As String)
            _intGracePeriod = Value
        End Set
    End Property
    <XmlElement("dtEffectiveDate")>
    Public Property dtEffectiveDate() As Date
        Get
            Return _dtEffectiveDate
        End Get
        Set(ByVal Value As Date)
            _dtEffectiveDate = Value
        End Set
    End Property
    <XmlElement("strStatus")>
    Public Property strStatus() As String
        Get
            Return _strStatus
        End Get
        Set(ByVal Value As String)
            _strStatus = Value
        End Set
    End Property
    <XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
    <XmlElement("intOrganisationID")>
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationID = Value
        End Set
    End Property
End Class

''' <summary>
''' Has no constructor, so ErrorCode and ErrorMessage start as Nothing. A response whose fields stay
''' Nothing omits those elements from the serialized XML.
''' </summary>
<XmlRootAttribute("EditPermitGracePeriodResponseInfo")>
Public Class EditPermitGracePeriodResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String

    <XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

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
