' XML-serializable input for the change-of-owner-address operation, naming the ticket, attendant,
' notes, event time, stage and reason, followed by the new owner name, five address lines,
' postcode and country. Each element name matches its property name.
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization

<XmlRoot("ChangeOwnerAddressPCNNotServedTMA2004RequestInfo")>
Public Class ChangeOwnerAddressPCNNotServedTMA2004RequestInfo
#Region "Request Parameters"


    <XmlElement("intTicketID")>
    Public Property intTicketID() As Integer

    <XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer

    <XmlElement("strNotes")>
    Public Property strNotes() As String

    ''' <summary>
    ''' This is a value type, so if the element is absent it keeps DateTime.MinValue rather than
    ''' null, just as the Integer IDs fall back to 0.
    ''' </summary>
    <XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As DateTime

    <XmlElement("intStageID")>
    Public Property intStageID() As Integer

    <XmlElement("intReasonID")>
    Public Property intReasonID() As Integer


    ''' <summary>
    ''' The remaining fields carry the replacement owner details.
    ''' </summary>
    <XmlElement("strNewName")>
    Public Property strNewName() As String

    <XmlElement("strNewAddress1")>
    Public Property strNewAddress1() As String

    <XmlElement("strNewAddress2")>
    Public Property strNewAddress2() As String

    <XmlElement("strNewAddress3")>
    Public Property strNewAddress3() As String

    <XmlElement("strNewAddress4")>
    Public Property strNewAddress4() As String

    <XmlElement("strNewAddress5")>
    Public Property strNewAddress5() As String

    <XmlElement("strNewPostcode")>
    Public Property strNewPostcode() As String

    <XmlElement("strNewCountry")>
    Public Property strNewCountry() As String

#End Region

End Class
