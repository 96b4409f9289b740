Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports torriZa.BO

''' <summary>
''' Web service to Mark Stat Dec OOT Accepted for the ticket.
''' </summary>
''' <remarks></remarks>
<WebService(Namespace:="http://tickets.example/", Description:="This web service contains the functions for Mark Stat Dec OOT Accepted TMA 2004 operation.")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class MarkStatDecOOTAcceptedTMA2004
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Receives RequestInfo class object which contains required information to Mark Stat Dec OOT Accepted for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage. 
    ''' </summary>
    ''' <param name="objRequest"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to Mark Stat Dec OOT Accepted for the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function MarkStatDecOOTAcceptedTMA2004(ByVal objRequest As MarkStatDecOOTAcceptedTMA2004RequestInfo) As MarkStatDecOOTAcceptedTMA2004ResponseInfo

        '' Create the reponse information class with specific error code and Error Message.
        Dim objResponse As New MarkStatDecOOTAcceptedTMA2004ResponseInfo
        Dim objBOTMA2004 As New torriZa.BO.BO_TicketTMA2004
        With objBOTMA2004
            .MarkStatDecOOTAcceptedTMA2004RequestInfo = objRequest
            Try
                .MarkStatDecOOTAcceptedTMA2004()
                objResponse.ErrorCode = objBOTMA2004.MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorCode
                objResponse.ErrorMessage = objBOTMA2004.MarkStatDecOOTAcceptedTMA2004ResponseInfo.ErrorMessage
            Catch ex As Exception
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With
        objBOTMA2004 = Nothing
        MarkStatDecOOTAcceptedTMA2004 = objResponse

    End Function

End Class

''' <summary>
''' Mark Stat Dec OOT Accepted for the ticket class.
''' </summary>
''' <remarks></remarks>
<XmlRootAttribute("MarkStatDecOOTAcceptedTMA2004RequestInfo")> _
Public Class MarkStatDecOOTAcceptedTMA2004RequestInfo
#Region "Member Data"
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    Private _intStageID As String
    Private _dtEventDateTime As DateTime
    Private _strNotes As String
    Private _intReasonID As Integer
#End Region


#Region "Public Info Property Members"

    ''' <summary>
    ''' Attendant Id property to perform the Mark Stat Dec OOT Accepted info.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            intAttendantId = _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    ''' <summary>
    ''' Ticket Id property to Mark Stat Dec OOT Accepted info.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal Value As Integer)
            _intTicketID = Value
        End Set
    End Property

    ''' <summary>
    ''' Stage Id property to Mark Stat Dec OOT Accepted info.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Event date and time to perform the Mark Stat Dec OOT Accepted info.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal Value As DateTime)
            _dtEventDateTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Notes to Mark Stat Dec OOT Accepted info.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            strNotes = _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property

    ''' <summary>
    ''' Reason to Mark Stat Dec OOT Accepted info.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal Value As Integer)
            _intReasonID = Value
        End Set
    End Property

#End Region
End Class

''' <summary>
''' Mark Stat Dec OOT Accepted for the ticket Response class.
''' </summary>
''' <remarks></remarks>
<XmlRootAttribute("MarkStatDecOOTAcceptedTMA2004ResponseInfo")> _
Public Class MarkStatDecOOTAcceptedTMA2004ResponseInfo
#Region "Member Data"
    Private _ErrorCode As String
    Private _ErrorMessage As String
#End Region

#Region "Constractor Code"
    Public Sub New()
        MyBase.New()
        'Constructor code. 
    End Sub

#End Region
#Region "Public Info Property Members"

    ''' <summary>
    ''' Error data in case, if an error occurs. ErrorCode property to send back the error data to user.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            ErrorCode = _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    ''' <summary>
    ''' Error data in case, if an error occurs. ErrorMessage property to send back the error data to user.
    ''' </summary>
    ''' <remarks></remarks>
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = _ErrorMessage
        End Get
        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set
    End Property
#End Region

End Class
