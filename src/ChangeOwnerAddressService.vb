' Exposes one SOAP operation that passes an owner name-and-address request to BO_Ticket and
' returns an error code and message. The web method sets ChangeOwnerAddressRequestInfo on a new
' business object, calls its ChangeOwnerAddress method, and copies the code and message from that
' object's ChangeOwnerAddressResponseInfo. An exception from the call becomes a normal response,
' not a SOAP fault. The request class carries ticket and stage identifiers along with a new name,
' address lines, postcode and country, and the XML serializer fills all of them through the
' property setters.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO

<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1), _
Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(),
WebService(Namespace:="http://www.pcnservice.example/", Description:="This web service contains the function to Add Notes  to selected PCN.")> _
Public Class ChangeOwnerAddress
    Inherits WebService

    <WebMethod(Description:="Web service used to Add Notes for the PCN selected , that Receives RequestInfo class object who contains required information to add notes,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function ChangeOwnerAddress(ByVal objRequest As ChangeOwnerAddressRequestInfo) As ChangeOwnerAddressResponseInfo
        Dim objResponse As New ChangeOwnerAddressResponseInfo
        ' This service uses BO_Ticket, whereas the hearing-date service uses BO_TicketTMA2004, so
        ' the two go through different business classes.
        Dim obj As New BO_Ticket
        With obj
            ' ChangeOwnerAddress takes no arguments, so its input travels through this property
            ' and its result comes back through ChangeOwnerAddressResponseInfo on the same object.
            .ChangeOwnerAddressRequestInfo = objRequest
            Try
                .ChangeOwnerAddress()
                ' A failure that BO_Ticket reports in its response, without throwing, reaches the
                ' caller as an ordinary return carrying that code and message.
                objResponse.ErrorCode = obj.ChangeOwnerAddressResponseInfo.ErrorCode
                objResponse.ErrorMessage = obj.ChangeOwnerAddressResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Err is set from the caught exception inside this Catch block, and its integer
                ' Number becomes text in the string ErrorCode.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        ' This only drops the local reference before the response is returned.
        obj = Nothing

        'Typical operation, finally Return the ResponseInfo class object back to the calling function 
        Return objResponse
    End Function

End Class

''' <summary>
''' The response is serialized back to the caller, and both fields hold text whatever their source.
''' </summary>
<System.Xml.Serialization.XmlRoot("ChangeOwnerAddressResponseInfo")> _
Public Class ChangeOwnerAddressResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <System.Xml.Serialization.XmlElement("ErrorCode")> _
        Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property
    ''' <summary>
    ''' Starting both fields as empty strings means the serialized response always contains
    ''' ErrorCode and ErrorMessage elements, because a Nothing string would be left out of the XML.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' Each XmlElement string fixes the wire name. Note that intAttendantID here ends in a capital D,
''' while the other request classes use intAttendantId, so callers must match each spelling exactly.
''' </summary>
<System.Xml.Serialization.XmlRoot("ChangeOwnerAddressRequestInfo")> _
Public Class ChangeOwnerAddressRequestInfo

    Private _intTicketID As Integer
    <System.Xml.Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property
    Private _intAttendantID As Integer
    <System.Xml.Serialization.XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    Private _strNotes As String
    <System.Xml.Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property
    ''' <summary>
    ''' DateTime is a value type, so an absent element leaves DateTime.MinValue, and absent integers
    ''' likewise stay 0.
    ''' </summary>
    Private _dtEventDateTime As DateTime
    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property
    Private _intStageID As Integer
    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property
    Private _intReasonID As Integer
    <System.Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

    'structure for individual new name and address
    Private _strNewName As String
    <System.Xml.Serialization.XmlElement("strNewName")> _
    Public Property strNewName() As String
        Get
            Return _strNewName
        End Get
        Set(ByVal Value As String)
            _strNewName = Value
        End Set
    End Property

    Private _strNewAddress1 As String
    <System.Xml.Serialization.XmlElement("strNewAddress1")> _
    Public Property strNewAddress1() As String
        Get
            Return _strNewAddress1
        End Get
        Set(ByVal Value As String)
            _strNewAddress1 = Value
        End Set
    End Property

    Private _strNewAddress2 As String
    <System.Xml.Serialization.XmlElement("strNewAddress2")> _
    Public Property strNewAddress2() As String
        Get
            Return _strNewAddress2
        End Get
        Set(ByVal Value As String)
            _strNewAddress2 = Value
        End Set
    End Property

    Private _strNewAddress3 As String
    <System.Xml.Serialization.XmlElement("strNewAddress3")> _
    Public Property strNewAddress3() As String
        Get
            Return _strNewAddress3
        End Get
        Set(ByVal Value As String)
            _strNewAddress3 = Value
        End Set
    End Property

    Private _strNewAddress4 As String
    <System.Xml.Serialization.XmlElement("strNewAddress4")> _
    Public Property strNewAddress4() As String
        Get
            Return _strNewAddress4
        End Get
        Set(ByVal Value As String)
            _strNewAddress4 = Value
        End Set
    End Property

    Private _strNewAddress5 As String
    <System.Xml.Serialization.XmlElement("strNewAddress5")> _
    Public Property strNewAddress5() As String
        Get
            Return _strNewAddress5
        End Get
        Set(ByVal Value As String)
            _strNewAddress5 = Value
        End Set
    End Property

    Private _strNewPostcode As String
    <System.Xml.Serialization.XmlElement("strNewPostcode")> _
    Public Property strNewPostcode() As String
        Get
            Return _strNewPostcode
        End Get
        Set(ByVal Value As String)
            _strNewPostcode = Value
        End Set
    End Property

    Private _strNewCountry As String
    <System.Xml.Serialization.XmlElement("strNewCountry")> _
    Public Property strNewCountry() As String
        Get
            Return _strNewCountry
        End Get
        Set(ByVal Value As String)
            _strNewCountry = Value
        End Set
    End Property

    ''' <summary>
    ''' The old details are held as a single text value, separate from the split new-address fields,
    ''' and nothing here builds or parses it.
    ''' </summary>
    Private _strOldDetails As String
    <System.Xml.Serialization.XmlElement("strOldDetails")> _
    Public Property strOldDetails() As String
        Get
            Return _strOldDetails
        End Get
        Set(ByVal Value As String)
            _strOldDetails = Value
        End Set
    End Property

    ''' <summary>
    ''' Like every other request field, this value is only carried through to the business object
    ''' and is not read in this file.
    ''' </summary>
    Private _intOperationID As Integer
    <System.Xml.Serialization.XmlElement("intOperationID")> _
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal Value As Integer)
            _intOperationID = Value
        End Set
    End Property

    ''' <summary>
    ''' The serializer needs this parameterless constructor. Unlike the response class, it leaves
    ''' every string as Nothing until a matching element is read.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
