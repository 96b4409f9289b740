Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Thin SOAP wrapper: each call creates a fresh BO_TicketTMA2004, runs one operation on it, and
''' turns the outcome or any exception into a two-field response.
''' </summary>
<WebService(Namespace:="http://www.torriza.example/", Description:="This web service contains the functions for Mark in Representation TMA 2004 operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class MarkInRepresentationTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' This function Receives RequestInfo class object which contains required information to mark In Representation TMA 2004 for the ticket. In return it will return ResponseInfo class object which will 
    ''' tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to mark In Representation TMA 2004 for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkInRepresentationTMA2004(ByVal objRequest As MarkInRepresentationTMA2004RequestInfo) As MarkInRepresentationTMA2004ResponseInfo

        ' A new response is filled here instead of returning the business object's own, so only
        ' ErrorCode and ErrorMessage cross the wire whatever else that object records.
        Dim objResponse As New MarkInRepresentationTMA2004ResponseInfo
        Dim objBOTicketTMA2004 As New torriZa.BO.BO_TicketTMA2004

        With objBOTicketTMA2004

            ' The request has to be in place before MarkInRepresentationTMA2004 is called, since
            ' the call is parameterless and reads everything from this property.
            .MarkInRepresentationTMA2004RequestInfo = objRequest

            Try

                ' Whatever the business object records in its response, success or failure, is
                ' copied across as it stands. Only an exception takes the catch path below.
                .MarkInRepresentationTMA2004()
                objResponse.ErrorCode = objBOTicketTMA2004.MarkInRepresentationTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOTicketTMA2004.MarkInRepresentationTMA2004ResponseInfo.ErrorMessage

            Catch ex As Exception

                ' Err.Number is set by the runtime from the caught exception. The Integer is
                ' converted to its decimal text because ErrorCode is a String.
                objResponse.ErrorCode = Err.Number
                ' Only ex.Message is returned; the stack trace and any inner exception are not
                ' passed on.
                objResponse.ErrorMessage = ex.Message

            End Try

        End With

        objBOTicketTMA2004 = Nothing

        ' Exceptions from the business call come back inside this response rather than as a SOAP
        ' fault. Only a failure while creating the objects, outside the Try, would fault.
        Return objResponse

    End Function

End Class


#Region "Xml Serialization Classess"


#Region "Request Class"
''' <summary>
''' XML shape of the TMA 2004 representation request, covering ticket, stage, reason and the
''' driver's name and address. Wire names come from each XmlElement, so the attendant element is
''' intAttendantId with a lowercase d.
''' </summary>
<Xml.Serialization.XmlRootAttribute("MarkInRepresentationTMA2004RequestInfo")> _
Public Class MarkInRepresentationTMA2004RequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' The stage is stored as a String behind an Integer property, so reads and writes convert.
    ''' Unset, it is Nothing, which reads back as 0.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    ''' <summary>
    ''' The driver's name, five address lines, postcode and country are plain Strings with no length
    ''' or format checks here. Any left out of the XML stay Nothing.
    ''' </summary>
    Private _strDriverName As String
    Private _strDriverAddress1 As String
    Private _strDriverAddress2 As String
    Private _strDriverAddress3 As String
    Private _strDriverAddress4 As String
    Private _strDriverAddress5 As String
    Private _strDriverPostcode As String
    Private _strDriverCountry As String

    ''' <summary>
    ''' The element name differs in case from the backing field; XML names are case-sensitive, so
    ''' callers must send intAttendantId exactly.
    ''' </summary>
    <Xml.Serialization.XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strDriverCountry")> _
    Public Property strDriverCountry() As String
        Get
            Return _strDriverCountry
        End Get
        Set(ByVal Value As String)
            _strDriverCountry = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strDriverPostcode")> _
    Public Property strDriverPostcode() As String
        Get
            Return _strDriverPostcode
        End Get
        Set(ByVal Value As String)
            _strDriverPostcode = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strDriverAddress5")> _
    Public Property strDriverAddress5() As String
        Get
            Return _strDriverAddress5
        End Get
        Set(ByVal Value As String)
            _strDriverAddress5 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strDriverAddress4")> _
    Public Property strDriverAddress4() As String
        Get
            Return _strDriverAddress4
        End Get
        Set(ByVal Value As String)
            _strDriverAddress4 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strDriverAddress3")> _
    Public Property strDriverAddress3() As String
        Get
            Return _strDriverAddress3
        End Get
        Set(ByVal Value As String)
            _strDriverAddress3 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strDriverAddress2")> _
    Public Property strDriverAddress2() As String
        Get
            Return _strDriverAddress2
        End Get
        Set(ByVal Value As String)
            _strDriverAddress2 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strDriverAddress1")> _
    Public Property strDriverAddress1() As String
        Get
            Return _strDriverAddress1
        End Get
        Set(ByVal Value As String)
            _strDriverAddress1 = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("strDriverName")> _
    Public Property strDriverName() As String
        Get
            Return _strDriverName
        End Get
        Set(ByVal Value As String)
            _strDriverName = Value
        End Set
    End Property

End Class
#End Region

#Region "Response Class"
''' <summary>
''' There is no constructor, so both fields start as Nothing, and an unset one is omitted from the
''' XML. The revoke response instead starts both at "".
''' </summary>
<Xml.Serialization.XmlRootAttribute("MarkInRepresentationTMA2004ResponseInfo")> _
Public Class MarkInRepresentationTMA2004ResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String

    <Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

End Class
#End Region

#End Region
