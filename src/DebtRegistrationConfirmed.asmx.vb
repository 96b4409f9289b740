Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

<WebService(Namespace:="http://www.torriza.example/", Description:="This web service contains the functions for Confirming Debt Registration operation.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class DebtRegistrationConfirmed
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' This function Receives RequestInfo class object which contains required information for Confirming Debt Registration  for the ticket. In return it will return ResponseInfo class object which will
    ''' tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Confirming Debt Registration  for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function DebtRegistrationConfirmed(ByVal objRequest As DebtRegistrationConfirmedRequestInfo) As DebtRegistrationConfirmedResponseInfo

        ' The response is built here rather than taken from the business object, so only ErrorCode
        ' and ErrorMessage reach the caller. On an exception it is the only object that gets
        ' filled in.
        Dim objResponse As New DebtRegistrationConfirmedResponseInfo
        Dim objBOTicket As New torriZa.BO.BO_Ticket

        With objBOTicket

            ' The request must be assigned before DebtRegistrationConfirmed runs, because that
            ' call takes no arguments and works from this property. Its outcome is read back from
            ' DebtRegistrationConfirmedResponseInfo.
            .DebtRegistrationConfirmedRequestInfo = objRequest

            Try

                .DebtRegistrationConfirmed()
                objResponse.ErrorCode = objBOTicket.DebtRegistrationConfirmedResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOTicket.DebtRegistrationConfirmedResponseInfo.ErrorMessage
                ' Field updates run after the main call, whatever error code it left, but only
                ' when xmlParams has text. In VB, comparing Nothing with String.Empty is already
                ' False, so the IsNothing test only makes the Nothing case explicit.
                If IsNothing(objRequest.xmlParams) = False AndAlso objRequest.xmlParams <> String.Empty Then
                    Dim BO_ConfigurableBulk As New torriZa.BO.BO_ConfigurableBulk
                    Dim xmlParams As String
                    ' Using disposes the bulk object as soon as parsing ends, even when
                    ' parseXMLAndUpdateFields throws.
                    Using BO_ConfigurableBulk
                        xmlParams = BO_ConfigurableBulk.parseXMLAndUpdateFields(objRequest.xmlParams)
                    End Using
                    ' Returned text counts as an update error unless it is empty, Nothing or
                    ' begins with "<br/>". Nothing equals String.Empty in VB, so StartsWith is
                    ' never reached for it. For example, an ErrorMessage of "Done" and a result of
                    ' "bad field" give "Done,<br/>but some field updation from page to database
                    ' was failed.Error:bad field".
                    If xmlParams <> String.Empty AndAlso Not xmlParams.StartsWith("<br/>") Then
                        objResponse.ErrorMessage = String.Format("{0},<br/>but some field updation from page to database was failed.Error:{1}", objResponse.ErrorMessage, xmlParams)
                    End If
                End If

            Catch ex As Exception

                ' This catch covers both the main call and the bulk update, so an exception from
                ' the update replaces the code and message already copied. Err.Number is the VB
                ' error number derived from the exception. It is an Integer, stored as its decimal
                ' text in the String ErrorCode, so 5 becomes "5".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try

        End With

        objBOTicket = Nothing

        Return objResponse

    End Function

End Class


#Region "Xml Serialization Classess"


#Region "Request Class"
''' <summary>
''' Serialized shape of the debt-registration request. Each property maps to an element of the name
''' given in its XmlElement, so wire spelling and case must be kept on rename. For example, the
''' element is intAttendantId even though the backing field ends in ID.
''' </summary>
<Xml.Serialization.XmlRootAttribute("DebtRegistrationConfirmedRequestInfo")> _
Public Class DebtRegistrationConfirmedRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' This field is held as a String, but intStageID exposes it as an Integer, so every get and
    ''' set converts. A value that was never set is Nothing, which VB converts to 0.
    ''' </summary>
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
    Private _xmlParams As String
    Private _nvDesc As String
    Private _nvStatus As String
    Private _intEventType As Integer
    Private _intEventDesc As Integer
    Private _bitPayment As Boolean
    Private _isBulkAction As Boolean

    ''' <summary>
    ''' Boolean elements left out of the request deserialize as False, and missing Integer elements
    ''' as 0.
    ''' </summary>
    <Xml.Serialization.XmlElement("isBulkAction")> _
    Public Property isBulkAction() As Boolean
        Get
            Return _isBulkAction
        End Get
        Set(ByVal Value As Boolean)
            _isBulkAction = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("bitPayment")> _
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intEventDesc")> _
    Public Property intEventDesc() As Integer
        Get
            Return _intEventDesc
        End Get
        Set(ByVal Value As Integer)
            _intEventDesc = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("intEventType")> _
    Public Property intEventType() As Integer
        Get
            Return _intEventType
        End Get
        Set(ByVal Value As Integer)
            _intEventType = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvStatus")> _
    Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement("nvDesc")> _
    Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    ''' <summary>
    ''' xmlParams is the only request member this service reads itself, to decide whether bulk field
    ''' updates run.
    ''' </summary>
    <Xml.Serialization.XmlElement("xmlParams")> _
    Public Property xmlParams() As String
        Get
            Return _xmlParams
        End Get
        Set(ByVal Value As String)
            _xmlParams = Value
        End Set
    End Property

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

End Class
#End Region

#Region "Response Class"
''' <summary>
''' Both members are Strings with no constructor default. When either is left Nothing, XmlSerializer
''' omits its element from the response.
''' </summary>
<Xml.Serialization.XmlRootAttribute("DebtRegistrationConfirmedResponseInfo")> _
Public Class DebtRegistrationConfirmedResponseInfo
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
