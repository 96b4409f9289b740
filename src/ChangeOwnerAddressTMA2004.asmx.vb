' Exposes one SOAP web method, cn, that accepts a request object of XML-mapped fields and returns
' a response holding only an error code and message. cn hands the request to a BO_TicketTMA2004
' object through a property, runs that object's ChangeOwnerAddressTMA2004 method, then copies the
' object's own response fields into a fresh ChangeOwnerAddressTMA2004ResponseInfo. An exception
' from the call or the copy becomes an error code and message instead of a SOAP fault. Both info
' classes are plain holders whose XML element names match their property names.
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Data.SqlClient

''' <summary>
''' the webservice containing the function to Change owner address to selected pcn
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to Change Owner Addresses to selected PCN.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class ChangeOwnerAddressTMA2004
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' cn works in three steps: attach the request to a new BO_TicketTMA2004, invoke its
    ''' ChangeOwnerAddressTMA2004 method, then copy the error code and message that object exposes
    ''' afterwards. cn checks none of the request's fields itself.
    ''' </summary>
    <WebMethod(Description:="Web service used to Change Owner Addresses for the PCN selected, that Receives RequestInfo class object who contains required information to Change Owner Addresses ,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function cn(ByVal objRequest As ChangeOwnerAddressTMA2004RequestInfo) As ChangeOwnerAddressTMA2004ResponseInfo

        ' Created before the Try so that the Catch branch has an object to write into.
        Dim objResponse As ChangeOwnerAddressTMA2004ResponseInfo = New ChangeOwnerAddressTMA2004ResponseInfo
        ' Construction and the request hand-off sit outside the Try. An exception there is not
        ' turned into ErrorCode/ErrorMessage; it reaches the caller as a SOAP fault.
        Dim objBOReceiveChangeOwnerAddressTMA2004Detail As torriZa.BO.BO_TicketTMA2004 = New torriZa.BO.BO_TicketTMA2004
        With objBOReceiveChangeOwnerAddressTMA2004Detail
            ' The business method takes no arguments, so this property is the only route by which
            ' the request reaches it. It must be set before the call below.
            .ChangeOwnerAddressTMA2004RequestInfo = objRequest
            Try
                .ChangeOwnerAddressTMA2004()
                ' Read from the business object's own response object after the call. If that
                ' object is Nothing, the resulting NullReferenceException lands in the Catch
                ' below.
                objResponse.ErrorCode = objBOReceiveChangeOwnerAddressTMA2004Detail.ChangeOwnerAddressTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOReceiveChangeOwnerAddressTMA2004Detail.ChangeOwnerAddressTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Visual Basic fills Err from the caught exception. Its Integer Number is
                ' implicitly converted to text for the String ErrorCode, so a failure reports a
                ' numeric code in string form next to the exception message.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try
        End With
        ' Only drops this method's reference. The response already holds the two string values, so
        ' nothing returned depends on the business object.
        objBOReceiveChangeOwnerAddressTMA2004Detail = Nothing
        Return objResponse

    End Function

End Class


''' <summary>
''' This class contains the response params for ChangeOwnerAddressTMA2004 operation
''' </summary>
<XmlRootAttribute("ChangeOwnerAddressTMA2004ResponseInfo")>
Public Class ChangeOwnerAddressTMA2004ResponseInfo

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


    ''' <summary>
    ''' Starting both fields at empty strings means an instance that is never filled serializes
    ''' ErrorCode and ErrorMessage as empty elements. A Nothing value would instead leave those
    ''' elements out of the XML.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

End Class

''' <summary>
''' This class contains the request params for ChangeOwnerAddressTMA2004 operation
''' </summary>
<XmlRootAttribute("ChangeOwnerAddressTMA2004RequestInfo")>
Public Class ChangeOwnerAddressTMA2004RequestInfo
    ''' <summary>
    ''' Each field is reached through a public property whose XmlElement name is the contract
    ''' callers must send, so renaming an attribute changes the request format. An Integer element
    ''' that is left out stays 0, because the serializer sets only the elements present.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _dtEventDateTime As DateTime
    Private _intStageID As Integer
    Private _intReasonID As Integer
    Private _strNewName As String
    Private _strNewAddress1 As String
    Private _strNewAddress2 As String
    Private _strNewAddress3 As String
    Private _strNewAddress4 As String
    Private _strNewAddress5 As String
    Private _strNewPostcode As String
    Private _strNewCountry As String
    Private _strOldDetails As String
    <XmlElement("strOldDetails")>
    Public Property strOldDetails() As String
        Get
            Return _strOldDetails
        End Get
        Set(ByVal Value As String)
            _strOldDetails = Value
        End Set
    End Property
    <XmlElement("strNewCountry")>
    Public Property strNewCountry() As String
        Get
            Return _strNewCountry
        End Get
        Set(ByVal Value As String)
            _strNewCountry = Value
        End Set
    End Property

    <XmlElement("strNewPostcode")>
    Public Property strNewPostcode() As String
        Get
            Return _strNewPostcode
        End Get
        Set(ByVal Value As String)
            _strNewPostcode = Value
        End Set
    End Property

    <XmlElement("strNewAddress5")>
    Public Property strNewAddress5() As String
        Get
            Return _strNewAddress5
        End Get
        Set(ByVal Value As String)
            _strNewAddress5 = Value
        End Set
    End Property

    <XmlElement("strNewAddress4")>
    Public Property strNewAddress4() As String
        Get
            Return _strNewAddress4
        End Get
        Set(ByVal Value As String)
            _strNewAddress4 = Value
        End Set
    End Property

    <XmlElement("strNewAddress3")>
    Public Property strNewAddress3() As String
        Get
            Return _strNewAddress3
        End Get
        Set(ByVal Value As String)
            _strNewAddress3 = Value
        End Set
    End Property

    <XmlElement("strNewAddress2")>
    Public Property strNewAddress2() As String
        Get
            Return _strNewAddress2
        End Get
        Set(ByVal Value As String)
            _strNewAddress2 = Value
        End Set
    End Property

    <XmlElement("strNewAddress1")>
    Public Property strNewAddress1() As String
        Get
            Return _strNewAddress1
        End Get
        Set(ByVal Value As String)
            _strNewAddress1 = Value
        End Set
    End Property

    <XmlElement("strNewName")>
    Public Property strNewName() As String
        Get
            Return _strNewName
        End Get
        Set(ByVal Value As String)
            _strNewName = Value
        End Set
    End Property

    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    <XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    ''' <summary>
    ''' Parsed from the XML date-time form. When the element is absent the value stays
    ''' DateTime.MinValue rather than Nothing, because DateTime is a value type.
    ''' </summary>
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property
    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

End Class
