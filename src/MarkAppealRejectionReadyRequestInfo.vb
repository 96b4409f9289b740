Imports System.Xml.Serialization

''' <summary>
''' Element names match the property names. The Integer, Boolean and Date members take their type
''' defaults when the element is absent, and strNotes becomes Nothing.
''' </summary>
<XmlRootAttribute("MarkAppealRejectionReadyRequestInfo")>
Public Class MarkAppealRejectionReadyRequestInfo
    <XmlElement("intTicketID")>
    Public Property intTicketID As Integer
    <XmlElement("intAttendantID")>
    Public Property intAttendantID As Integer
    <XmlElement("intReasonId")>
    Public Property intReasonId As Integer
    <XmlElement("strNotes")>
    Public Property strNotes As String
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime As Date
    <XmlElement("intStageID")>
    Public Property intStageID As Integer
    <XmlElement("bitLetter")>
    Public Property bitLetter As Boolean
End Class
