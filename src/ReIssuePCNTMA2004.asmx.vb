' Exposes one SOAP web method that runs the reissue action for a ticket through BO_TicketTMA2004
' and returns only an error code and message. The method sets the business object's
' ReIssuePCNTMA2004RequestInfo, calls its ReIssuePCNTMA2004 method, and copies the code and
' message from its ReIssuePCNTMA2004ResponseInfo. The request must therefore be assigned before
' the call. The other two classes define the XML shapes of that request and response.
Imports System.Web.Services
Imports System.Xml.Serialization
Imports torriZa.BO

<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to perform ReIssue PCN action on selected ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class ReIssuePCNTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Any exception from the business object is caught and reported as a normal response, not as a
    ''' SOAP fault.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform ReIssuePCNTMA2004,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function ReIssuePCNTMA2004(ByVal objRequest As ReIssuePCNTMA2004RequestInfo) As ReIssuePCNTMA2004ResponseInfo
        Dim objResponseInfo As New ReIssuePCNTMA2004ResponseInfo
        Dim objBO As New BO_TicketTMA2004
        With objBO
            ' Must be set before the call below, because the business object reads its request
            ' from this property.
            .ReIssuePCNTMA2004RequestInfo = objRequest
            Try
                .ReIssuePCNTMA2004()
                ' The codes returned on success or failure are the ones the business object wrote
                ' into its own response info.
                objResponseInfo.ErrorCode = objBO.ReIssuePCNTMA2004ResponseInfo.ErrorCode
                objResponseInfo.ErrorMessage = objBO.ReIssuePCNTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is the Visual Basic error number for the caught exception, not a code
                ' chosen by the business object.
                objResponseInfo.ErrorCode = CStr(Err.Number)
                objResponseInfo.ErrorMessage = ex.Message
            End Try
        End With
        ' Only drops the local reference once the response has been filled.
        objBO = Nothing
        Return objResponseInfo
    End Function

End Class

''' <summary>
''' Holds only the error code and error message, whichever path set them.
''' </summary>
<XmlRootAttribute("ReIssuePCNTMA2004ResponseInfo")> _
Public Class ReIssuePCNTMA2004ResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    ''' <summary>
    ''' Empty strings make XmlSerializer emit both elements even when the business object assigned
    ''' neither.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub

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
''' Here the root element name is the same as the class name.
''' </summary>
<XmlRootAttribute("ReIssuePCNTMA2004RequestInfo")> _
Public Class ReIssuePCNTMA2004RequestInfo
    ''' <summary>
    ''' When the matching element is absent from the request XML, integers default to 0, the Date to
    ''' DateTime.MinValue, and the strings to Nothing.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intReasonId As Integer
    Private _strNotes As String
    Private _dtEventDateTime As Date
    Private _intStageID As Integer
    Private _strOwnerName As String
    Private _strOwnerAddress1 As String
    Private _strOwnerAddress2 As String
    Private _strOwnerAddress3 As String
    Private _strOwnerAddress4 As String
    Private _strOwnerAddress5 As String
    Private _strOwnerPostcode As String
    Private _strOwnerCountry As String
    Private _intCategoryID As Integer
    Private _nvLocaleID As String

    ''' <summary>
    ''' Category and locale travel with this request in addition to the ticket, stage, reason and
    ''' owner fields that the change-owner request also carries.
    ''' </summary>
    <XmlElement("intCategoryID")> _
    Public Property intCategoryID() As Integer
        Get
            Return _intCategoryID
        End Get
        Set(ByVal Value As Integer)
            _intCategoryID = Value
        End Set
    End Property
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("intAttendantID")> _
        Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' The element is spelled intReasonId with a lower-case d, matching this property, so client
    ''' XML must use that exact case.
    ''' </summary>
    <XmlElement("intReasonId")> _
    Public Property intReasonId() As Integer
        Get
            Return _intReasonId
        End Get
        Set(ByVal Value As Integer)
            _intReasonId = Value
        End Set
    End Property

    <XmlElement("strNotes")> _
        Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared as Date, so a request without this element carries DateTime.MinValue, not Nothing.
    ''' </summary>
    <XmlElement("dtEventDateTime")> _
        Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElement("intStageID")> _
        Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' The owner is described by a name, five address lines, a postcode and a country, each an
    ''' optional string.
    ''' </summary>
    <XmlElement("strOwnerCountry")> _
        Public Property strOwnerCountry() As String
        Get
            Return _strOwnerCountry
        End Get
        Set(ByVal Value As String)
            _strOwnerCountry = Value
        End Set
    End Property


    <XmlElement("strOwnerPostcode")> _
    Public Property strOwnerPostcode() As String
        Get
            Return _strOwnerPostcode
        End Get
        Set(ByVal Value As String)
            _strOwnerPostcode = Value
        End Set
    End Property

    <XmlElement("strOwnerAddress5")> _
    Public Property strOwnerAddress5() As String
        Get
            Return _strOwnerAddress5
        End Get
        Set(ByVal Value As String)
            _strOwnerAddress5 = Value
        End Set
    End Property


    <XmlElement("strOwnerAddress4")> _
    Public Property strOwnerAddress4() As String
        Get
            Return _strOwnerAddress4
        End Get
        Set(ByVal Value As String)
            _strOwnerAddress4 = Value
        End Set
    End Property

    <XmlElement("strOwnerAddress3")> _
    Public Property strOwnerAddress3() As String
        Get
            Return _strOwnerAddress3
        End Get
        Set(ByVal Value As String)
            _strOwnerAddress3 = Value
        End Set
    End Property

    <XmlElement("strOwnerAddress2")> _
    Public Property strOwnerAddress2() As String
        Get
            Return _strOwnerAddress2
        End Get
        Set(ByVal Value As String)
            _strOwnerAddress2 = Value
        End Set
    End Property

    <XmlElement("strOwnerAddress1")> _
    Public Property strOwnerAddress1() As String
        Get
            Return _strOwnerAddress1
        End Get
        Set(ByVal Value As String)
            _strOwnerAddress1 = Value
        End Set
    End Property

    <XmlElement("strOwnerName")> _
    Public Property strOwnerName() As String
        Get
            Return _strOwnerName
        End Get
        Set(ByVal Value As String)
            _strOwnerName = Value
        End Set
    End Property

    ''' <summary>
    ''' The locale is sent as a string under the element name nvLocaleID.
    ''' </summary>
    <XmlElement("nvLocaleID")> _
        Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property
End Class
