Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.EventManagement
Imports torriZa.BO
Imports System.Xml.Serialization

''' <summary>
''' Publishes one SOAP operation that forwards a ticket request to BO_TicketTMA2004 and reports only
''' that class's error fields back to the caller.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to Process DVLA VQ5 TMA 2004 to selected PCN.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class ProcessDVLAVQ5TMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The request is attached to a new BO_TicketTMA2004, and ProcessDVLAVQ5TMA2004 is called on
    ''' it. The two error fields are then copied from the business object's response into a response
    ''' this method owns. Any exception inside the Try, including a NullReferenceException if the
    ''' business object's response is Nothing, is returned as ErrorCode and ErrorMessage rather than
    ''' as a SOAP fault.
    ''' </summary>
    <WebMethod(Description:="Web service used to Porcess DVLA VQ5 TMA 2004 for the PCN selected, that Receives RequestInfo class object who contains required information to Change Owner Addresses ,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function ProcessDVLAVQ5TMA2004(ByVal objRequest As ProcessDVLAVQ5TMA2004RequestInfo) As ProcessDVLAVQ5TMA2004ResponseInfo

        ' On both the success path and the Catch path, its empty-string defaults are overwritten
        ' before the method returns.
        Dim objResponse As New ProcessDVLAVQ5TMA2004ResponseInfo()
        Dim BO As New BO_TicketTMA2004()

        With BO

            ' This must be set before the call below, because ProcessDVLAVQ5TMA2004 takes no
            ' arguments. Being outside the Try, a failure here is not converted into an error
            ' response.
            .ProcessDVLAVQ5TMA2004RequestInfo = objRequest
            Try
                .ProcessDVLAVQ5TMA2004()
                ' The fields are copied rather than the instance being returned, so only ErrorCode
                ' and ErrorMessage reach the caller. If the business object leaves them Nothing,
                ' Nothing replaces the empty-string defaults.
                objResponse.ErrorCode = BO.ProcessDVLAVQ5TMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = BO.ProcessDVLAVQ5TMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is the Visual Basic error number recorded for the caught exception.
                ' It is converted from Integer to String, so for example 5 becomes "5".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' The response holds only copied strings, so it keeps no link to the business object after
        ' this line.
        BO = Nothing
        Return objResponse
    End Function

End Class

''' <summary>
''' Unlike the other response classes, both fields start as empty strings rather than Nothing. That
''' difference disappears whenever a Nothing value is copied in.
''' </summary>
<XmlRoot("ProcessDVLAVQ5TMA2004ResponseInfo")> _
Public Class ProcessDVLAVQ5TMA2004ResponseInfo

    Private _ErrorCode As String = ""
    Private _ErrorMessage As String = ""


    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property


End Class

''' <summary>
''' None of these fields has an initializer. An omitted element arrives as Nothing for strings, 0
''' for integers and DateTime.MinValue for dtEventDateTime.
''' </summary>
<XmlRoot("ProcessDVLAVQ5TMA2004RequestInfo")> _
Public Class ProcessDVLAVQ5TMA2004RequestInfo

    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _dtEventDateTime As DateTime
    Private _intStageID As Integer
    Private _intReasonID As Integer
    Private _strNewName As String
    ''' <summary>
    ''' The five address lines, postcode and country are separate elements. This class neither joins
    ''' them nor requires any of them.
    ''' </summary>
    Private _strNewAddress1 As String
    Private _strNewAddress2 As String
    Private _strNewAddress3 As String
    Private _strNewAddress4 As String
    Private _strNewAddress5 As String
    Private _strNewPostcode As String
    Private _strNewCountry As String
    ''' <summary>
    ''' A single free-text string, kept apart from the structured new-address fields.
    ''' </summary>
    Private _strOldDetails As String
    Private _strMake As String
    Private _strModel As String
    Private _strColour As String

    <XmlElement("strOldDetails")> Public Property strOldDetails() As String

        Get
            Return _strOldDetails
        End Get

        Set(ByVal Value As String)
            _strOldDetails = Value
        End Set

    End Property

    <XmlElement("strNewCountry")> Public Property strNewCountry() As String

        Get
            Return _strNewCountry
        End Get

        Set(ByVal Value As String)
            _strNewCountry = Value
        End Set

    End Property


    <XmlElement("strNewPostcode")> Public Property strNewPostcode() As String

        Get
            Return _strNewPostcode
        End Get

        Set(ByVal Value As String)
            _strNewPostcode = Value
        End Set

    End Property

    <XmlElement("strNewAddress5")> Public Property strNewAddress5() As String

        Get
            Return _strNewAddress5
        End Get

        Set(ByVal Value As String)
            _strNewAddress5 = Value
        End Set

    End Property

    <XmlElement("strNewAddress4")> Public Property strNewAddress4() As String

        Get
            Return _strNewAddress4
        End Get

        Set(ByVal Value As String)
            _strNewAddress4 = Value
        End Set

    End Property

    <XmlElement("strNewAddress3")> Public Property strNewAddress3() As String

        Get
            Return _strNewAddress3
        End Get

        Set(ByVal Value As String)
            _strNewAddress3 = Value
        End Set

    End Property

    <XmlElement("strNewAddress2")> Public Property strNewAddress2() As String

        Get
            Return _strNewAddress2
        End Get

        Set(ByVal Value As String)
            _strNewAddress2 = Value
        End Set

    End Property

    <XmlElement("strNewAddress1")> Public Property strNewAddress1() As String

        Get
            Return _strNewAddress1
        End Get

        Set(ByVal Value As String)
            _strNewAddress1 = Value
        End Set

    End Property

    <XmlElement("strNewName")> Public Property strNewName() As String

        Get
            Return _strNewName
        End Get

        Set(ByVal Value As String)
            _strNewName = Value
        End Set

    End Property

    ''' <summary>
    ''' An omitted ticket ID deserializes as 0. This class does not reject that value.
    ''' </summary>
    <XmlElement("intTicketID")> Public Property intTicketID() As Integer

        Get
            Return _intTicketID
        End Get

        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set

    End Property

    <XmlElement("intAttendantID")> Public Property intAttendantID() As Integer

        Get
            Return _intAttendantID
        End Get

        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set

    End Property

    <XmlElement("strNotes")> Public Property strNotes() As String

        Get
            Return _strNotes
        End Get

        Set(ByVal Value As String)
            _strNotes = Value
        End Set

    End Property

    ''' <summary>
    ''' Read in xsd:dateTime form. If the element is omitted, the value is DateTime.MinValue, not
    ''' the time of the call.
    ''' </summary>
    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As DateTime

        Get
            Return _dtEventDateTime
        End Get

        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set

    End Property

    <XmlElement("intStageID")> Public Property intStageID() As Integer

        Get
            Return _intStageID
        End Get

        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set

    End Property

    <XmlElement("intReasonID")> Public Property intReasonID() As Integer

        Get
            Return _intReasonID
        End Get

        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set

    End Property

    ''' <summary>
    ''' Make, model and colour are optional strings, each left Nothing when the element is absent.
    ''' </summary>
    <XmlElement("strMake")> Public Property strMake() As String

        Get
            Return _strMake
        End Get

        Set(ByVal Value As String)
            _strMake = Value
        End Set

    End Property

    <XmlElement("strModel")> Public Property strModel() As String

        Get
            Return _strModel
        End Get

        Set(ByVal Value As String)
            _strModel = Value
        End Set

    End Property

    <XmlElement("strColour")> Public Property strColour() As String

        Get
            Return _strColour
        End Get

        Set(ByVal Value As String)
            _strColour = Value
        End Set

    End Property

End Class
