Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports torriZa.BO
Imports torriZa.DB_Access
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' This web service contains the function to add new Pre Pay Card.
''' </summary>
<WebService(Namespace:="http://www.torriZa.com/", _
Description:="This web service contains the function to add new Pre Pay Card.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AddProofOfOwnership
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object who contains all values need to add new Pre Pay Card,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.
    ''' </summary>
    ''' <param name="objRequest">RequestInfo class object</param>
    ''' <returns>returns ResponseInfo class object</returns>
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to add new Pre Pay Card,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function AddProofOfOwnership(ByVal objRequest As AddProofOfOwnershipRequestInfo) As AddProofOfOwnershipResponseInfo
        ' This first response object reaches the caller only on the exception path; on success it
        ' is replaced by the business object's own response object.
        Dim objResponse As New AddProofOfOwnershipResponseInfo
        Dim objTicket As BO_Ticket

        ' A new BO_Ticket is created for each call. The request is assigned to its
        ' AddProofOfOwnershipRequestInfo property before the action runs, because
        ' AddProofOfOwnership takes no arguments.
        objTicket = New BO_Ticket()

        With objTicket
            .AddProofOfOwnershipRequestInfo = objRequest
            Try
                .AddProofOfOwnership()
                ' Unlike the other services here, the whole response object is taken by reference
                ' instead of copying fields, which is how its ID reaches the caller. If the
                ' business object left this property Nothing, the method would return Nothing.
                objResponse = objTicket.AddProofOfOwnershipResponseInfo
            Catch ex As Exception
                ' Exceptions from the action are reported on the fresh response: ErrorCode gets
                ' Err.Number as text and ErrorMessage the exception text. ID stays 0 because
                ' nothing on this path sets it.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try
        End With

        ' Clearing the local reference does not affect the returned object, which may be the
        ' business object's own response instance.
        objTicket = Nothing
        Return objResponse
    End Function

End Class

''' <summary>
''' This is the input for the add-proof-of-ownership action, filled by the XML serializer from
''' elements named by the XmlElement attributes. Value-type members the client leaves out arrive as
''' 0 or False.
''' </summary>
<XmlRoot("AddProofOfOwnershipRequestInfo")> _
Public Class AddProofOfOwnershipRequestInfo
    Private _intTicketID As Integer
    ''' <summary>
    ''' String members stay Nothing when their elements are absent; the serializer does not put
    ''' empty strings in their place.
    ''' </summary>
    Private _nvProofTypeDesc As String
    Private _nvDesc As String
    Private _nvStatus As String
    Private _intEventType As Integer
    ''' <summary>
    ''' _intEventDesc is typed Integer, so its element must hold a whole number. Non-numeric text
    ''' makes deserialization fail before the web method runs.
    ''' </summary>
    Private _intEventDesc As Integer
    Private _intReasonID As Integer
    Private _intClampRemovalStageID As Integer
    Private _intStageID As Integer
    ''' <summary>
    ''' Both flags default to False when omitted, so a client that wants either one set must send
    ''' its element explicitly with a true value.
    ''' </summary>
    Private _bitSaveStage As Boolean
    Private _bitPayment As Boolean
    Private _intAttendantID As Integer
    Private _nvLocaleID As String
    ''' <summary>
    ''' The three proof selectors are integers and read as 0 when omitted. A string companion for
    ''' the non-owner identity proof travels separately in _nvProofOfIdentityNonOwnerOther.
    ''' </summary>
    Private _intProofOfVehicleOwnership As Integer
    Private _intProofOfIdentityOwner As Integer
    Private _intProofOfIdentityNonOwner As Integer
    Private _nvProofOfIdentityNonOwnerOther As String
    ''' <summary>
    ''' isOwner is a plain Boolean, so an omitted element reads the same as an explicit false.
    ''' </summary>
    Private _isOwner As Boolean
    ' Add Proof Of Ownership
    Private _ntxtTextDesc As String


    ''' <summary>
    ''' The properties are declared in a different order from their fields. Each element name comes
    ''' from its XmlElement attribute, so renaming a property here leaves the element name
    ''' unchanged.
    ''' </summary>
    <XmlElement("intProofOfVehicleOwnership")> Public Property intProofOfVehicleOwnership() As Integer
        Get
            Return _intProofOfVehicleOwnership
        End Get
        Set(ByVal Value As Integer)
            _intProofOfVehicleOwnership = Value
        End Set
    End Property

    <XmlElement("intProofOfIdentityOwner")> Public Property intProofOfIdentityOwner() As Integer
        Get
            Return _intProofOfIdentityOwner
        End Get
        Set(ByVal Value As Integer)
            _intProofOfIdentityOwner = Value
        End Set
    End Property

    <XmlElement("intProofOfIdentityNonOwner")> Public Property intProofOfIdentityNonOwner() As Integer
        Get
            Return _intProofOfIdentityNonOwner
        End Get
        Set(ByVal Value As Integer)
            _intProofOfIdentityNonOwner = Value
        End Set
    End Property

    <XmlElement("nvProofOfIdentityNonOwnerOther")> Public Property nvProofOfIdentityNonOwnerOther() As String
        Get
            Return _nvProofOfIdentityNonOwnerOther
        End Get
        Set(ByVal Value As String)
            _nvProofOfIdentityNonOwnerOther = Value
        End Set
    End Property

    <XmlElement("isOwner")> Public Property isOwner() As Boolean
        Get
            Return _isOwner
        End Get
        Set(ByVal Value As Boolean)
            _isOwner = Value
        End Set
    End Property


    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    <XmlElement("nvProofTypeDesc")> Public Property nvProofTypeDesc() As String
        Get
            Return _nvProofTypeDesc
        End Get
        Set(ByVal Value As String)
            _nvProofTypeDesc = Value
        End Set
    End Property

    <XmlElement("nvDesc")> Public Property nvDesc() As String
        Get
            Return _nvDesc
        End Get
        Set(ByVal Value As String)
            _nvDesc = Value
        End Set
    End Property

    <XmlElement("nvStatus")> Public Property nvStatus() As String
        Get
            Return _nvStatus
        End Get
        Set(ByVal Value As String)
            _nvStatus = Value
        End Set
    End Property

    <XmlElement("intEventType")> Public Property intEventType() As Integer
        Get
            Return _intEventType
        End Get
        Set(ByVal Value As Integer)
            _intEventType = Value
        End Set
    End Property

    <XmlElement("intEventDesc")> Public Property intEventDesc() As Integer
        Get
            Return _intEventDesc
        End Get
        Set(ByVal Value As Integer)
            _intEventDesc = Value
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

    <XmlElement("intClampRemovalStageID")> Public Property intClampRemovalStageID() As Integer
        Get
            Return _intClampRemovalStageID
        End Get
        Set(ByVal Value As Integer)
            _intClampRemovalStageID = Value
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

    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    <XmlElement("bitSaveStage")> Public Property bitSaveStage() As Boolean
        Get
            Return _bitSaveStage
        End Get
        Set(ByVal Value As Boolean)
            _bitSaveStage = Value
        End Set
    End Property


    <XmlElement("bitPayment")> Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal Value As Boolean)
            _bitPayment = Value
        End Set
    End Property

    <XmlElement("nvLocaleID")> Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property

    <XmlElement("ntxtTextDesc")> Public Property ntxtTextDesc() As String
        Get
            Return _ntxtTextDesc
        End Get
        Set(ByVal Value As String)
            _ntxtTextDesc = Value
        End Set
    End Property

End Class

''' <summary>
''' This is the reply for the add action. It has no constructor, so on the exception path ErrorCode
''' starts as Nothing until the catch sets it, and ID keeps its default of 0.
''' </summary>
<XmlRoot("AddProofOfOwnershipResponseInfo")> _
Public Class AddProofOfOwnershipResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    ''' <summary>
    ''' ID is the one value the other two replies lack. The web method never sets it itself, so it
    ''' is filled only when the business object's own response instance is returned.
    ''' </summary>
    Private _ID As Integer

    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property

    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property

    <XmlElement("ID")> Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property

End Class
