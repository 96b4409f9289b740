' Exposes a SOAP web method that extends a ticket's next stage date by handing the caller's
' request to BO_Ticket and returning a small status object. The request and response types are
' plain XML-serialised data carriers whose element names match their property names. No exception
' from the business call reaches the SOAP layer. Success and failure both come back as ErrorCode
' and ErrorMessage in the response object.
Imports Microsoft.VisualBasic
Imports torriZa.BO
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Web

'''-----------------------------------------------------------------------------
''' <summary>
'''     This class expose functions to perform the Allow Additional Days action.
''' </summary>
'''-----------------------------------------------------------------------------
<WebService(Namespace:="http://www.parkingservice.example/",
Description:="This web service contains the functions to perform the Allow Additional Days action.")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class AllowAdditionalDays
    Inherits WebService

    ''' <summary>
    ''' Copies the whole request into BO_Ticket, runs addAdditionalDays, then copies the business
    ''' object's own error code and message out; the Using block disposes the BO_Ticket whether the
    ''' call succeeds or throws.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains the required information for adding days & weeks to the next stage date. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function AddAdditionalDays(ByVal objRequest As allowAdditionalDaysRequestInfo) As allowAdditionalDaysResponseInfo
        Dim allowAdditionalDaysResponseInfoObj As New allowAdditionalDaysResponseInfo
        Using objAllowAdditionalDays As New BO_Ticket
            With objAllowAdditionalDays
                .allowAdditionalDaysRequestInfo = objRequest
                Try
                    .addAdditionalDays()
                    ' Reads the result that addAdditionalDays left on the business object, so
                    ' these two lines must follow that call.
                    allowAdditionalDaysResponseInfoObj.ErrorCode = objAllowAdditionalDays.allowAdditionalDaysResponseInfo.ErrorCode
                    allowAdditionalDaysResponseInfoObj.ErrorMessage = objAllowAdditionalDays.allowAdditionalDaysResponseInfo.ErrorMessage

                Catch ex As Exception
                    ' Inside a Catch, VB's Err object reflects the caught exception; its numeric
                    ' code is converted to text because ErrorCode is a String.
                    allowAdditionalDaysResponseInfoObj.ErrorCode = Err.Number
                    allowAdditionalDaysResponseInfoObj.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        Return allowAdditionalDaysResponseInfoObj
    End Function
End Class

''' <summary>
''' Request payload deserialised from the SOAP body; the object is handed to BO_Ticket as is, and
''' nothing in this file checks its values, so an absent integer element arrives as 0.
''' </summary>
<XmlRoot("allowAdditionalDaysRequestInfo")> _
Public Class allowAdditionalDaysRequestInfo
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property
    Private _intTicketID As Integer

    ''' <summary>
    ''' Carried as a Date, separately from the string form nvNextStageDate further down; this class
    ''' does not link the two.
    ''' </summary>
    <XmlElement("dtNextStageDate")> _
    Public Property dtNextStageDate() As Date
        Get
            Return _dtNextStageDate
        End Get
        Set(ByVal Value As Date)
            _dtNextStageDate = Value
        End Set
    End Property
    Private _dtNextStageDate As Date

    <XmlElement("ntxtNotes")> _
    Public Property ntxtNotes() As String
        Get
            Return _ntxtNotes
        End Get
        Set(ByVal Value As String)
            _ntxtNotes = Value
        End Set
    End Property
    Private _ntxtNotes As String

    <XmlElement("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property
    Private _intAttendantID As Integer

    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal Value As Date)
            _dtEventDateTime = Value
        End Set
    End Property
    Private _dtEventDateTime As Date

    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property
    Private _intStageID As Integer


    <XmlElement("intNoOfDays")> _
    Public Property intNoOfDays() As Integer
        Get
            Return _intNoOfDays
        End Get
        Set(ByVal Value As Integer)
            _intNoOfDays = Value
        End Set
    End Property
    Private _intNoOfDays As Integer

    <XmlElement("nvNextStageDate")> _
    Public Property nvNextStageDate() As String
        Get
            Return _nvNextStageDate
        End Get
        Set(ByVal Value As String)
            _nvNextStageDate = Value
        End Set
    End Property
    Private _nvNextStageDate As String

    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property
    Private _intReasonID As Integer

    <XmlElement("intAssignedTo")> _
    Public Property intAssignedTo() As Integer
        Get
            Return _intAssignedTo
        End Get
        Set(ByVal Value As Integer)
            _intAssignedTo = Value
        End Set
    End Property
    Private _intAssignedTo As Integer

    ''' <summary>
    ''' Plain String with no default, so it is Nothing when the element is absent from the request.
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
    Private _nvLocaleID As String

End Class

''' <summary>
''' Status returned to the caller; both values come either from BO_Ticket's own response or from the
''' caught exception.
''' </summary>
<XmlRoot("allowAdditionalDaysResponseInfo")> _
Public Class allowAdditionalDaysResponseInfo
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set
    End Property
    Private _ErrorCode As String

    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property
    Private _ErrorMessage As String
End Class
