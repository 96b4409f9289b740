Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Web

'===========================================================================================================
' This web service contains the functions(web method) to Remove Witness.
'===========================================================================================================
<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to Remove Witness.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class RemoveWitness
    Inherits System.Web.Services.WebService

    ' =============================================================================================
    ' Function	 : RemoveWitness
    ' Purpose	 : This web method removes a witness
    ' Inputs	 : RemoveWitnessRequestInfo
    ' Returns	 : RemoveWitnessResponseInfo
    ' Dated    : 20 Dec 2019    
    ' ==============================================================================================
    <System.Web.Services.WebMethod(Description:="Receives RequestInfo class object which contains required information for Remove Witness Operation on the ticket. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")> _
    Public Function RemoveWitness(ByVal objRequest As RemoveWitnessRequestInfo) As RemoveWitnessResponseInfo

        Dim objRemoveWitnessResponse As New RemoveWitnessResponseInfo() ' Created response object
        Dim objTicket As torriZa.BO.BO_Ticket = New torriZa.BO.BO_Ticket()


        With objTicket

            .RemoveWitnessRequestInfo = objRequest


            Try

                .RemoveWitness()

                objRemoveWitnessResponse.ErrorCode = objTicket.RemoveWitnessResponseInfo.ErrorCode
                objRemoveWitnessResponse.ErrorMessage = objTicket.RemoveWitnessResponseInfo.ErrorMessage

            Catch ex As Exception

                objRemoveWitnessResponse.ErrorCode = Err.Number
                objRemoveWitnessResponse.ErrorMessage = ex.Message

            End Try
        End With

        objTicket = Nothing

        Return objRemoveWitnessResponse


    End Function

End Class

'=================================================================================
'Creates an class member for Request to be done
'RemoveWitnessRequestInfo for method RemoveWitness
'Scope : RemoveWitnessRequestInfo and its Properties
'Created : 20 Dec 2019
'====================================================================================

<XmlRoot("RemoveWitnessRequestInfo")> _
Public Class RemoveWitnessRequestInfo
    Private _intAttendantID As Integer
    <XmlElement("intAttendantId")> _
    Public Property intAttendantId() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    Private _intTicketID As Integer
    <XmlElement("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    Private _intStageID As String
    <XmlElement("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property
    Private _intWitnessID As Integer
    <XmlElement("intWitnessID")> _
    Public Property intWitnessID() As Integer
        Get
            Return _intWitnessID
        End Get
        Set(ByVal value As Integer)
            _intWitnessID = value
        End Set
    End Property

    Private _dtEventDateTime As DateTime
    <XmlElement("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    Private _strNotes As String
    <XmlElement("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
     Private _intReasonID As Integer
    <XmlElement("intReasonID")> _
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property


End Class

'=================================================================================
'Creates an class member for ResponseInfo for to be received
'RemoveWitnessResponseInfo for method RemoveWitness
'Scope : RemoveWitnessResponseInfo and its Properties
'Created : 04 Feb 2019
' Modified : 20 Dec 2019
'====================================================================================

<XmlRoot("RemoveWitnessResponseInfo")> _
Public Class RemoveWitnessResponseInfo
    Private _ErrorCode As String
    <XmlElement("ErrorCode")> _
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElement("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

End Class
