' Exposes a SOAP web method that performs the permit letter print action. It passes the caller's
' request to BO_Permit and returns the outcome as an error code and message. The request and
' response classes are XML-serialised carriers whose element names match their properties. Any
' exception raised while the letter is produced is caught and reported in the response instead of
' reaching the SOAP layer.
Imports torriZa.BO
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Web

'''-----------------------------------------------------------------------------
''' <summary>
''' This class exposes functions to perform the Permit Letter Out action for the PDA Lite
''' </summary>
'''-----------------------------------------------------------------------------
<WebService(Namespace:="http://www.parkingservice.example/",
Description:="This web service contains the functions to perform the Permit Letter Out action.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class PrintPermit
    Inherits WebService

    ''' <summary>
    ''' Hands the whole request object to BO_Permit and runs GetPrintPermitletter. It then copies
    ''' out the code and message that call left on the business object. The Using block disposes
    ''' BO_Permit on both success and failure.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to perform the Print Permit Letter action. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function PrintLetter(ByVal objRequest As PrintPermitletterRequestInfo) As PrintPermitletterResponseInfo
        Dim res As New PrintPermitletterResponseInfo
        Using objGetPrintPermit As New BO_Permit
            With objGetPrintPermit

                .PrintPermitletterRequestInfo = objRequest
                Try
                    .GetPrintPermitletter()
                    ' These reads depend on GetPrintPermitletter having run first, since they take
                    ' the business object's own response.
                    res.ErrorCode = objGetPrintPermit.PrintPermitLetterResponseInfo.ErrorCode
                    res.ErrorMessage = objGetPrintPermit.PrintPermitLetterResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' Err reflects the exception caught here; its number becomes the String
                    ' ErrorCode and the exception text becomes the message.
                    res.ErrorCode = Err.Number
                    res.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        Return res
    End Function
End Class
''' <summary>
''' Request payload; nothing in this file checks it before it is handed to BO_Permit, so values such
''' as intPermitID pass as received, with 0 for an absent integer element.
''' </summary>
<System.Xml.Serialization.XmlRoot("PrintPermitletterRequestInfo")> _
Public Class PrintPermitletterRequestInfo
    <XmlElement("intPermitID")> _
    Public Property intPermitID() As Integer
        Get
            Return _intPermitID
        End Get
        Set(ByVal Value As Integer)
            _intPermitID = Value
        End Set
    End Property
    Private _intPermitID As Integer

    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantId
        End Get
        Set(ByVal Value As Integer)
            _intAttendantId = Value
        End Set
    End Property
    Private _intAttendantId As Integer

    ''' <summary>
    ''' Date time of the event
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
    Private _dtEventDateTime As Date

    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageId
        End Get
        Set(ByVal Value As Integer)
            _intStageId = Value
        End Set
    End Property
    Private _intStageId As Integer

    ''' <summary>
    ''' NOTES TEXT(max 2000 CHARACTERS)
    ''' </summary>
    <XmlElement("ntxtEventNotes")> _
    Public Property ntxtEventNotes() As String
        Get
            Return _ntxtEventNotes
        End Get
        Set(ByVal Value As String)
            _ntxtEventNotes = Value
        End Set
    End Property
    Private _ntxtEventNotes As String

    ''' <summary>
    ''' Free-form operation name supplied by the caller; this file neither sets nor checks it.
    ''' </summary>
    <XmlElement("nvOperation")> _
    Public Property nvOperation() As String
        Get
            Return _nvOperation
        End Get
        Set(ByVal Value As String)
            _nvOperation = Value
        End Set
    End Property
    Private _nvOperation As String

    ''' <summary>
    ''' Date time of the event(in string format) for which event log data is to be retrieved (Max 30 characters)
    ''' </summary>
    <XmlElement("nvEventDateTime")> _
    Public Property nvEventDateTime() As String
        Get
            Return _nvEventDateTime
        End Get
        Set(ByVal Value As String)
            _nvEventDateTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for the string form of the event time, held apart from the Date in
    ''' dtEventDateTime with no link between the two.
    ''' </summary>
    Private _nvEventDateTime As String

    ''' <summary>
    ''' To Support Multi-Language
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
''' Outcome returned to the caller, filled either from BO_Permit's own response or from a caught
''' exception.
''' </summary>
<System.Xml.Serialization.XmlRoot("PrintPermitletterResponseInfo")> _
Public Class PrintPermitletterResponseInfo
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
