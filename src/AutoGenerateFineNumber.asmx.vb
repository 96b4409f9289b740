Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Web

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
WebServiceAttribute(Namespace:="http://www.ticketing.example/",
         Description:="This web service contains the function to auto generate permit number for the organisation's pattern."), _
 Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AutoGenerateFineNumber
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' Creates a new fine business object for each call, hands it the request, runs generation,
    ''' then returns the response object that the business object produces in place of the local
    ''' one. Any exception is turned into ErrorCode and ErrorMessage rather than reaching the caller
    ''' as a SOAP fault.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to generate Fine number,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage and for successful it will also return the Fine number generated")> _
    Public Function ce(ByVal objRequest As AutoGenerateFineNumberRequestInfo) As AutoGenerateFineNumberResponseInfo
        With New torriZa.BO.BO_Fine
            Dim objResponse As New AutoGenerateFineNumberResponseInfo
            Try
                ' All three steps use the same instance, so the request set here and the response
                ' read two lines down belong to the same call.
                .AutoGenerateFineNumberRequestInfo = objRequest
                .AutoGenerateFineNumber()
                ' On success the local object is discarded and replaced, so the values returned,
                ' including strFineNumber, are whatever the business object's response holds. If
                ' an earlier step throws, this line never runs and the locally built object goes
                ' back with its constructor defaults.
                objResponse = .AutoGenerateFineNumberResponseInfo()
            Catch ex As Exception
                ' Err.Number is the VB error number for the caught exception, converted implicitly
                ' to String, so 5 is sent as "5". ErrorMessage carries the exception text
                ' unchanged.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
            Return objResponse
        End With
    End Function

End Class
<Serialization.XmlRoot("AutoGenerateFineNumberResponseInfo")> _
Public Class AutoGenerateFineNumberResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    Private _strFineNumber As String


    <Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
    <Serialization.XmlElement("strFineNumber")> _
    Public Property strFineNumber() As String
        Get
            Return _strFineNumber
        End Get
        Set(ByVal value As String)
            _strFineNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Both error fields start as empty strings rather than Nothing. strFineNumber has no default,
    ''' so a reply built only from this constructor (the failure path) carries no fine number.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""

    End Sub

End Class
''' <summary>
''' Holds the two integer inputs. An element missing from the request XML leaves its property at 0,
''' because the fields have no initializers.
''' </summary>
<Serialization.XmlRoot("AutoGenerateFineNumberRequestInfo")> _
Public Class AutoGenerateFineNumberRequestInfo
    Private _intOrganisationID As Integer
    Private _intAttendantId As Integer

    <Serialization.XmlElement("intOrganisationID")> _
    Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(value As Integer)
            _intOrganisationID = value
        End Set
    End Property

    <Serialization.XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(value As Integer)
            _intAttendantId = value
        End Set
    End Property

End Class
