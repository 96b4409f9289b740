Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

<WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the function to perform ReIssue PCN action on selected ticket.")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ReIssuePCN
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Inside this class, the public Err property hides the VB runtime Err object by name, which is
    ''' why the Catch below must use Information.Err. It carries no WebMethod attribute, so it is
    ''' not exposed as a SOAP operation.
    ''' </summary>
    Private _Err As Object
    Public Property Err() As Object
        Get
            Return _Err
        End Get
        Set(ByVal value As Object)
            _Err = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern as the other ticket services. The request is placed on BO_Ticket,
    ''' ReIssuePCN runs with no arguments, and only ErrorCode and ErrorMessage come back. Any
    ''' exception is turned into a normal response instead of a SOAP fault.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to perform ReIssuePCN,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function ReIssuePCN(ByVal objRequest As ReIssuePCNRequestInfo) As ReIssuePCNResponseInfo
        Dim objResponse As New ReIssuePCNResponseInfo
        Dim objTicket As New torriZa.BO.BO_Ticket
        With objTicket
            .ReIssuePCNRequestInfo = objRequest

            Try
                ' The request property was set on the line above; this call relies on it being in
                ' place first.
                .ReIssuePCN()
                objResponse.ErrorCode = objTicket.ReIssuePCNResponseInfo.ErrorCode
                objResponse.ErrorMessage = objTicket.ReIssuePCNResponseInfo.ErrorMessage
            Catch ex As Exception
                ' Qualified with Information because a plain Err would resolve to the class's own
                ' Err property, which this method never assigns, rather than the runtime error
                ' state set by the Catch.
                objResponse.ErrorCode = Information.Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try
        End With
        objTicket = Nothing
        ReIssuePCN = objResponse
    End Function
End Class

''' <summary>
''' Response contract for the re-issue operation; both fields are strings so they can carry text
''' from either the business layer or the Catch block.
''' </summary>
<XmlRoot("ReIssuePCNResponseInfo")> _
Public Class ReIssuePCNResponseInfo
    Private _ErrorCode As String
    <XmlElementAttribute("ErrorCode")> _
     Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    Private _ErrorMessage As String
    <XmlElementAttribute("ErrorMessage")> _
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Both fields start as empty strings rather than Nothing, so XmlSerializer always writes both
    ''' elements, even when no value was assigned.
    ''' </summary>
    Public Sub New()
        Me.ErrorCode = ""
        Me.ErrorMessage = ""
    End Sub

End Class

''' <summary>
''' Request contract with no declared constructor, so VB supplies the public parameterless one that
''' XmlSerializer needs. Missing elements leave Integers at 0, the string as Nothing and the date as
''' DateTime.MinValue.
''' </summary>
<XmlRoot("ReIssuePCNRequestInfo")> _
Public Class ReIssuePCNRequestInfo

    Private _intTicketID As Integer
    <XmlElementAttribute("intTicketID")> _
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property

    Private _intAttendantID As Integer
    <XmlElementAttribute("intAttendantID")> _
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    ''' <summary>
    ''' Element names are case-sensitive. This contract spells them intReasonId and intAttendantID,
    ''' which differ from the spellings in other request types, so callers cannot reuse those
    ''' element names here.
    ''' </summary>
    Private _intReasonId As Integer
    <XmlElementAttribute("intReasonId")> _
    Public Property intReasonId() As Integer
        Get
            Return _intReasonId
        End Get
        Set(ByVal value As Integer)
            _intReasonId = value
        End Set
    End Property

    Private _strNotes As String
    <XmlElementAttribute("strNotes")> _
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    Private _dtEventDateTime As DateTime
    <XmlElementAttribute("dtEventDateTime")> _
    Public Property dtEventDateTime() As DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As DateTime)
            _dtEventDateTime = value
        End Set
    End Property

    Private _intStageID As Integer
    <XmlElementAttribute("intStageID")> _
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

End Class
