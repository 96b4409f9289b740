' Exposes one SOAP operation that marks a formal representation as received on a selected ticket.
' It binds the deserialized request to a ticket business object, runs that object's operation, and
' copies the object's error code and message into a serializable response. The request and
' response classes are plain XML-mapped holders. The order of steps matters: the request is bound
' first, then the operation is called, then its result is read. An exception raised by the
' operation or while reading its result is turned into an error code and message in the response
' rather than a fault.
Imports System.Web
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

''' <summary>
''' This web service contains the function to Mark Formal Representation Received to selected PCN.
''' </summary>
<WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to Mark Formal Representation Received to selected PCN.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MarkFormalRepresentationReceivedTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Web service used to Mark Formal Representation Received TMA 2004 for the PCN selected, 
    ''' that Receives RequestInfo class object who contains required information to Mark Formal Representation Received TMA 2004,
    ''' In return it will send ResponseInfo class object which will tell whether an operation is successfull, if not it will return errorCode and errorMessage.
    ''' </summary>
    <WebMethod(Description:="Web service used to Mark Formal Representation Received TMA 2004 for the PCN selected, that Receives RequestInfo class object who contains required information to Mark Formal Representation Received TMA 2004, In return it will send ResponseInfo class object which will tell whether an operation is successfull, if not it will return errorCode and errorMessage.")> _
    Function MarkFormalRepresentationReceivedTMA2004(ByVal objRequest As MarkFormalRepresentationReceivedTMA2004RequestInfo) As MarkFormalRepresentationReceivedTMA2004ResponseInfo
        'Create an object of responseInfo class
        Dim ObjResponse As New MarkFormalRepresentationReceivedTMA2004ResponseInfo
        'Create a object of BO class
        Dim ObjTickets As New torriZa.BO.BO_TicketTMA2004
        ' Declared outside the Try so that the Catch clause below can reuse this variable by name
        ' instead of declaring its own.
        Dim objException As Exception
        ' The request is bound to the business object before the Try, so an exception from that
        ' assignment is not caught here and reaches the caller as a SOAP fault.
        With ObjTickets
            'Set the values of operations to objects properties
            .MarkFormalRepresentationReceivedTMA2004RequestInfo = objRequest
            ' The business object's result is read only after the call, so it reflects this call's
            ' outcome. If that result object is Nothing, the NullReferenceException lands in the
            ' Catch and its message is returned.
            Try
                ' Calls the operation
                .MarkFormalRepresentationReceivedTMA2004()
                'Set the operation result values to responseInfo object
                ObjResponse.ErrorCode = ObjTickets.MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorCode
                ObjResponse.ErrorMessage = ObjTickets.MarkFormalRepresentationReceivedTMA2004ResponseInfo.ErrorMessage
            Catch objException

                ' The VB runtime fills Err.Number from the caught exception. It is an Integer, so
                ' it is stored as its decimal text. A failure therefore still produces a normal
                ' response instead of a fault.
                ObjResponse.ErrorCode = Err.Number
                ObjResponse.ErrorMessage = objException.Message
            End Try
        End With
        ' Releasing the business object does not affect the result, because the response already
        ' holds the two strings read from it.
        ObjTickets = Nothing
        Return ObjResponse
    End Function
End Class

''' <summary>
''' It contains errorCode and errorMessage along with operations values 
''' </summary>
<XmlRootAttribute("MarkFormalRepresentationReceivedTMA2004ResponseInfo")> _
Public Class MarkFormalRepresentationReceivedTMA2004ResponseInfo

    ''' <summary>
    ''' These start as empty strings. Whatever value the operation or the Catch block assigns
    ''' replaces them, and a Nothing value is left out of the serialized XML.
    ''' </summary>
    Private _ErrorCode As String = ""
    Private _ErrorMessage As String = ""

    <XmlElementAttribute("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(ByVal value As String)
            Me._ErrorCode = value
        End Set
    End Property

    <XmlElementAttribute("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set(ByVal value As String)
            Me._ErrorMessage = value
        End Set
    End Property
End Class
''' <summary>
''' This class is used to pass the values to operations.
''' </summary>
<XmlRootAttribute("MarkFormalRepresentationReceivedTMA2004RequestInfo")> _
Public Class MarkFormalRepresentationReceivedTMA2004RequestInfo

    ''' <summary>
    ''' XmlSerializer fills these fields from the SOAP body. When an element is absent, Integer
    ''' fields stay 0, the Date stays Date.MinValue and String fields stay Nothing. Those defaults
    ''' are what the business object receives.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    ''' <summary>
    ''' Without a DataType setting, this Date maps to xs:dateTime, so clients must send it in that
    ''' format.
    ''' </summary>
    Private _dtEventDateTime As Date
    Private _intStageID As Integer
    Private _intReasonID As Integer
    Private _strDriverName As String
    ''' <summary>
    ''' Each address line is a separate optional element, independent of the others.
    ''' </summary>
    Private _strDriverAddress1 As String
    Private _strDriverAddress2 As String
    Private _strDriverAddress3 As String
    Private _strDriverAddress4 As String
    Private _strDriverAddress5 As String
    Private _strDriverPostcode As String
    Private _strDriverCountry As String
    Private _intUserAssignedTo As Integer

    ''' <summary>
    ''' XmlSerializer writes and expects elements in property declaration order, which differs from
    ''' the field order above. Reordering these properties changes the published schema sequence.
    ''' Element names are case sensitive and must match exactly.
    ''' </summary>
    <XmlElementAttribute("strDriverCountry")> _
    Public Property strDriverCountry() As String
        Get
            Return Me._strDriverCountry
        End Get
        Set(ByVal value As String)
            Me._strDriverCountry = value
        End Set
    End Property

    <XmlElementAttribute("strDriverPostcode")> _
    Public Property strDriverPostcode() As String
        Get
            Return Me._strDriverPostcode
        End Get
        Set(ByVal value As String)
            Me._strDriverPostcode = value
        End Set
    End Property


    <XmlElementAttribute("strDriverAddress5")> _
    Public Property strDriverAddress5() As String
        Get
            Return Me._strDriverAddress5
        End Get
        Set(ByVal value As String)
            Me._strDriverAddress5 = value
        End Set
    End Property

    <XmlElementAttribute("strDriverAddress4")> _
    Public Property strDriverAddress4() As String
        Get
            Return Me._strDriverAddress4
        End Get
        Set(ByVal value As String)
            Me._strDriverAddress4 = value
        End Set
    End Property

    <XmlElementAttribute("strDriverAddress3")> _
    Public Property strDriverAddress3() As String
        Get
            Return Me._strDriverAddress3
        End Get
        Set(ByVal value As String)
            Me._strDriverAddress3 = value
        End Set
    End Property

    <XmlElementAttribute("strDriverAddress2")> _
    Public Property strDriverAddress2() As String
        Get
            Return Me._strDriverAddress2
        End Get
        Set(ByVal value As String)
            Me._strDriverAddress2 = value
        End Set
    End Property

    <XmlElementAttribute("strDriverAddress1")> _
    Public Property strDriverAddress1() As String
        Get
            Return Me._strDriverAddress1
        End Get
        Set(ByVal value As String)
            Me._strDriverAddress1 = value
        End Set
    End Property

    <XmlElementAttribute("strDriverName")> _
    Public Property strDriverName() As String
        Get
            Return Me._strDriverName
        End Get
        Set(ByVal value As String)
            Me._strDriverName = value
        End Set
    End Property

    <XmlElementAttribute("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElementAttribute("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElementAttribute("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    <XmlElementAttribute("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property

    <XmlElementAttribute("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    <XmlElementAttribute("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    <XmlElementAttribute("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intUserAssignedTo = Value
        End Set
    End Property
End Class
