' Serializable request carrying a single ticket number in a ticketNumber element.
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

<XmlRoot("GetPVTStatusRequest")>
Public Class GetPVTStatusRequest
    <XmlElement("ticketNumber")>
    Public Property TicketNumber As String

End Class
