' Defines the XML shape of the Return From Stat Dec Rejected request, binding each property to an
' element under the root ReturnFromStatDecRejectedRequestInfo.
Imports System.Xml.Serialization

<XmlRoot("ReturnFromStatDecRejectedRequestInfo")> Public Class ReturnFromStatDecRejectedRequestInfo
    Private _intAttendantID As Integer
    Private _intTicketID As Integer
    ''' <summary>
    ''' Two stage values travel together, intStageID and intnewStageID, as separate Integer
    ''' elements; either reads 0 when its element is absent.
    ''' </summary>
    Private _intStageID As Integer
    Private _intnewStageID As Integer
    Private _dtEventDateTime As Date
    Private _strNotes As String
    Private _intReasonID As Integer

    ''' <summary>
    ''' The element is spelled intAttendantId, so XML using intAttendantID, as the Mark notice
    ''' request does, would not bind here.
    ''' </summary>
    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
        Get
            intAttendantId = _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property
    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
        Get
            intTicketID = _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
        End Set
    End Property
    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            intStageID = _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property
    <XmlElement("intnewStageID")> Public Property intnewStageID() As Integer
        Get
            intnewStageID = _intnewStageID
        End Get
        Set(ByVal value As Integer)
            _intnewStageID = value
        End Set
    End Property
    ''' <summary>
    ''' Read from an xsd:dateTime value; left at Date.MinValue when the element is missing.
    ''' </summary>
    <XmlElement("dtEventDateTime")> Public Property dtEventDateTime() As Date
        Get
            dtEventDateTime = _dtEventDateTime
        End Get
        Set(ByVal value As Date)
            _dtEventDateTime = value
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing when the element is absent; an empty element gives an empty string.
    ''' </summary>
    <XmlElement("strNotes")> Public Property strNotes() As String
        Get
            strNotes = _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property
    ''' <summary>
    ''' Spelled intReasonID, unlike intReasonId in the Mark notice request.
    ''' </summary>
    <XmlElement("intReasonID")> Public Property intReasonID() As Integer
        Get
            intReasonID = _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property
End Class
