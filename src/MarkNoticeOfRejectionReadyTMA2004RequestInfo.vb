' Defines the XML shape of the request for the Mark notice of Rejection Ready TMA 2004 action;
' each property is bound to an element of the same name under the root element
' MarkNoticeOfRejectionReadyTMA2004RequestInfo.
Imports System.Xml.Serialization
Imports System.Web.Services

<XmlRoot("MarkNoticeOfRejectionReadyTMA2004RequestInfo")> Public Class MarkNoticeOfRejectionReadyTMA2004RequestInfo
    ''' <summary>
    ''' When the XmlSerializer finds no element for an Integer or Date property, the field keeps its
    ''' default, 0 or Date.MinValue, and a missing strNotes stays Nothing.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intReasonId As Integer
    Private _strNotes As String
    Private _dtEventDateTime As Date
    Private _intStageID As Integer
    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Set(ByVal value As Integer)
            Me._intTicketID = value
        End Set
        Get
            Return Me._intTicketID
        End Get
    End Property
    <XmlElement("intAttendantID")> Public Property intAttendantID() As Integer
        Set(ByVal value As Integer)
            Me._intAttendantID = value
        End Set
        Get
            Return Me._intAttendantID
        End Get
    End Property
    ''' <summary>
    ''' The element is spelled intReasonId here, while the other requests in this service use
    ''' intReasonID; XML names are case-sensitive, so callers must match this spelling.
    ''' </summary>
    <XmlElement("intReasonId")> Public Property intReasonId() As Integer
        Set(ByVal value As Integer)
            Me._intReasonId = value
        End Set
        Get
            Return Me._intReasonId
        End Get
    End Property
    <XmlElement("strNotes")> Public Property strNotes() As String
        Set(ByVal value As String)
            Me._strNotes = value
        End Set
        Get
            Return Me._strNotes
        End Get
    End Property
    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
        Set(ByVal value As Date)
            Me._dtEventDateTime = value
        End Set
        Get
            Return Me._dtEventDateTime
        End Get
    End Property
    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Set(ByVal value As Integer)
            Me._intStageID = value
        End Set
        Get
            Return Me._intStageID
        End Get
    End Property

End Class
