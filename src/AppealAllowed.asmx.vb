Imports System.Web.Services
Imports System.ComponentModel
Imports System.Web
Imports torriZa.BO

''' <summary>
''' This web service contains the function to perform Mark Appeal acceptance action on selected ticket.
''' </summary>
''' <remarks></remarks> 
<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to perform Mark Appeal acceptance action on selected ticket.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AppealAllowed
    Inherits System.Web.Services.WebService


     ''' <summary>
     ''' Follows the same pattern as AddAudio. The request is handed to a new business object
     ''' through a property, MarkAppealAcceptanceReady runs with no arguments, and its two result
     ''' strings are copied into a new reply.
     ''' </summary>
     <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform Appeal Allowed,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
     Public Function MarkAppealAcceptanceReady(ByVal objRequest As MarkAppealAcceptanceReadyRequestInfo) As MarkAppealAcceptanceReadyResponseInfo

         Dim MarkAppealAcceptanceRestofirstresp As New MarkAppealAcceptanceReadyResponseInfo
         Dim objBO_Ticket As New BO_Ticket

         With objBO_Ticket
             ' This must come before the call, because the parameterless MarkAppealAcceptanceReady
             ' can only get the ticket, attendant, reason, notes, stage and letter flag through
             ' this property.
             .MarkAppealAcceptanceReadyRequestInfo = objRequest
             Try

                 .MarkAppealAcceptanceReady()
                 MarkAppealAcceptanceRestofirstresp.ErrorCode = objBO_Ticket.MarkAppealAcceptanceReadyResponseInfo.ErrorCode
                 MarkAppealAcceptanceRestofirstresp.ErrorMessage = objBO_Ticket.MarkAppealAcceptanceReadyResponseInfo.ErrorMessage

             Catch ex As Exception
                 ' An exception from the business call becomes a normal reply: ErrorCode gets the
                 ' Err number as text and ErrorMessage gets the exception message, so no SOAP
                 ' fault reaches the caller.
                 MarkAppealAcceptanceRestofirstresp.ErrorCode = Err.Number
                 MarkAppealAcceptanceRestofirstresp.ErrorMessage = ex.Message
             End Try

         End With

         ' This drops the local reference only. The reply already holds its own copies of the two
         ' strings.
         objBO_Ticket = Nothing

         Return MarkAppealAcceptanceRestofirstresp

     End Function
End Class

''' <summary>
''' Defines the serialized reply: ErrorCode and ErrorMessage elements under the root
''' MarkAppealAcceptanceReadyResponseInfo.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute(ElementName:="MarkAppealAcceptanceReadyResponseInfo")> _
Public Class MarkAppealAcceptanceReadyResponseInfo
    ''' <summary>
    ''' Sets both strings to empty through the properties, so neither element is dropped from the
    ''' XML when left unassigned. The fields below have no initializers, so nothing overwrites these
    ''' values after the constructor runs.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
    Private _ErrorCode As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set(ByVal value As String)
            Me._ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String

    ''' <remarks/>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="ErrorMessage")> _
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
''' Request root for marking appeal acceptance. Elements the caller leaves out keep their defaults:
''' 0 for the IDs, Nothing for strNotes, Date.MinValue for dtEventDateTime and False for bitLetter.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute(ElementName:="MarkAppealAcceptanceReadyRequestInfo")> _
Public Class MarkAppealAcceptanceReadyRequestInfo

    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intReasonId As Integer
    Private _strNotes As String
    Private _dtEventDateTime As Date
    Private _intStageID As Integer
    Private _bitLetter As Boolean
    Public Sub New()

    End Sub
    <System.Xml.Serialization.XmlElementAttribute(elementName:="intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return Me._intTicketID
        End Get
        Set(ByVal value As Integer)
            Me._intTicketID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(elementName:="intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set(ByVal value As Integer)
            Me._intAttendantID = value
        End Set
    End Property

    ''' <summary>
    ''' The element is spelled intReasonId, with a lowercase d, unlike intReasonID in the other
    ''' requests. XML element names are case-sensitive, so clients must send exactly this spelling.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="intReasonId")> _
    Public Property intReasonId() As Integer
        Get
            Return Me._intReasonId
        End Get
        Set(ByVal value As Integer)
            Me._intReasonId = value
        End Set
    End Property


    <System.Xml.Serialization.XmlElementAttribute(elementName:="strNotes")> _
    Public Property strNotes() As String
        Get
            Return Me._strNotes
        End Get
        Set(ByVal value As String)
            Me._strNotes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(elementName:="dtEventDateTime")> _
    Public Property dtEventDateTime() As Date
        Get
            Return Me._dtEventDateTime
        End Get
        Set(ByVal value As Date)
            Me._dtEventDateTime = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(elementName:="intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set(ByVal value As Integer)
            Me._intStageID = value
        End Set
    End Property

    ''' <summary>
    ''' Deserialized as an xsd:boolean, so the XML must carry true, false, 1 or 0. If the element is
    ''' absent the value is False.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(elementName:="bitLetter")> _
    Public Property bitLetter() As Boolean
        Get
            Return Me._bitLetter
        End Get
        Set(ByVal value As Boolean)
            Me._bitLetter = value
        End Set
    End Property


End Class
