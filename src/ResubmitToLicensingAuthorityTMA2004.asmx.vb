Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.ticketing.example/", Description:="This web service contains the functions for Resubmit To Licensing Authority TMA 2004 Operation on a Ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ResubmitToLicensingAuthorityTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Passes the request to BO_TicketTMA2004, runs the resubmit action, and returns the error code
    ''' and message it set. Any exception is caught and reported in those same fields.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information for Resubmit To Licensing Authority TMA 2004 operation. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function ResubmitToLicensingAuthorityTMA2004(ByVal objRequest As ResubmitToLicensingAuthorityTMA2004RequestInfo) As ResubmitToLicensingAuthorityTMA2004ResponseInfo

        Dim objRes As New ResubmitToLicensingAuthorityTMA2004ResponseInfo

        ' The business object is created without Using and is only released by clearing the
        ' reference after the call.
        Dim objBO As New BO_TicketTMA2004

        With objBO
            ' Set the request before running the action, because the action takes no arguments and
            ' reads this property.
            .ResubmitToLicensingAuthorityTMA2004RequestInfo = objRequest
            Try
                .ResubmitToLicensingAuthorityTMA2004()
                objRes.ErrorCode = .ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorCode
                objRes.ErrorMessage = .ResubmitToLicensingAuthorityTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Err.Number is converted to text for ErrorCode. Because the exception is caught
                ' here, the client never receives a SOAP fault from this method.
                objRes.ErrorCode = Err.Number
                objRes.ErrorMessage = ex.Message
            End Try
        End With

        objBO = Nothing

        Return objRes

    End Function

End Class

''' <summary>
''' Defines the XML request body with one element per property. Elements left out keep their
''' defaults: 0 for the integers, DateTime.MinValue for dtEventDateTime, and Nothing for strNotes.
''' </summary>
<System.Xml.Serialization.XmlRoot("ResubmitToLicensingAuthorityTMA2004RequestInfo")> _
Public Class ResubmitToLicensingAuthorityTMA2004RequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intUserAssignedTo As Integer
    ''' <summary>
    ''' Stored as a String but exposed as an Integer, so every access converts. Setting 3 stores
    ''' "3", and reading converts "3" back to 3. If the value was never set, the field is Nothing,
    ''' which VB converts to 0 on read.
    ''' </summary>
    Private _intStageID As String

    Private _dtEventDateTime As DateTime
    Private _strNotes As String

    Private _intReasonID As Integer

    ''' <summary>
    ''' The XML element is "intAttendantId" while the field is _intAttendantID. Clients must match
    ''' the element name exactly.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    ''' <summary>
    ''' Carried through to the business object unchanged; this class does not check that the user
    ''' exists.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intUserAssignedTo")> _
    Public Property intUserAssignedTo() As Integer
        Get
            Return _intUserAssignedTo
        End Get
        Set(ByVal value As Integer)
            _intUserAssignedTo = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
End Class

''' <summary>
''' Both fields are strings. On the catch path, ErrorCode holds the text form of Err.Number and
''' ErrorMessage holds the exception message.
''' </summary>
<System.Xml.Serialization.XmlRoot("ResubmitToLicensingAuthorityTMA2004ResponseInfo")> _
Public Class ResubmitToLicensingAuthorityTMA2004ResponseInfo
    Private _ErrorCode As String
    Private _ErrorMessage As String
    <System.Xml.Serialization.XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property
End Class
