''' <summary>
''' Holds the data for a permit renewal request and is serialized as XML: operation, reason, event
''' and stage IDs, permit and attendant IDs, a registration, notes, a locale and three dates. Most
''' members are plain auto-properties. dtValidUntil and dtDOA are kept in nullable fields but
''' exposed as non-nullable Date, while dtIssueDate is a Date? itself.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute("RenewPermitRequestInfo")>
Public Class RenewPermitRequestInfo

	''' <summary>
	''' Only the getters and setters below read or write these fields.
	''' </summary>
	Private _dtValidUntil As Date?
	Private _dtDOA As Date?

	<System.Xml.Serialization.XmlElementAttribute("intOperationID")>
	Public Property intOperationID As Integer
	<System.Xml.Serialization.XmlElementAttribute("intReasonID")>
	Public Property intReasonID As Integer
	<System.Xml.Serialization.XmlElementAttribute("boolIsSaveStage")>
	Public Property boolIsSaveStage As Boolean
	<System.Xml.Serialization.XmlElementAttribute("pstrDescCol")>
	Public Property pstrDescCol As String
	<System.Xml.Serialization.XmlElementAttribute("pstrStatus")>
	Public Property pstrStatus As String
	<System.Xml.Serialization.XmlElementAttribute("pintEventDescID")>
	Public Property pintEventDescID As Integer
	<System.Xml.Serialization.XmlElementAttribute("pintEventTypeID")>
	Public Property pintEventTypeID As Integer
	''' <summary>
	''' An issue date that is never set stays Nothing here, rather than reading back as
	''' Date.MinValue as the two dates below do.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute("dtIssueDate")>
	Public Property dtIssueDate As Date?
	<System.Xml.Serialization.XmlElementAttribute("intPermitID")>
	Public Property intPermitID As Integer
	<System.Xml.Serialization.XmlElementAttribute("intAttendantID")>
	Public Property intAttendantID As Integer
	<System.Xml.Serialization.XmlElementAttribute("strReg")>
	Public Property strReg As String

	''' <summary>
	''' Until a value is assigned, the getter gives Date.MinValue.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute("dtValidUntil")>
	Public Property dtValidUntil As Date
		Get
			' The serializer sees a plain Date, so this element is always written, holding
			' MinValue when nothing was assigned.
			Return _dtValidUntil.GetValueOrDefault()
		End Get
		Set(value As Date)
			' The Date widens to Date?, so after any assignment, MinValue included, the field has
			' a value.
			_dtValidUntil = value
		End Set
	End Property

	''' <summary>
	''' This follows the same rule as dtValidUntil.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute("dtDOA")>
	Public Property dtDOA As Date
		Get
			Return _dtDOA.GetValueOrDefault()
		End Get
		Set(value As Date)
			_dtDOA = value
		End Set
	End Property

	<System.Xml.Serialization.XmlElementAttribute("strNotes")>
	Public Property strNotes As String
	<System.Xml.Serialization.XmlElementAttribute("strEventNotes")>
	Public Property strEventNotes As String
	''' <summary>
	''' An element missing from the request leaves this as 0.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute("intNewStageId")>
	Public Property intNewStageId As Integer
	<System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>
	Public Property nvLocaleID As String

End Class
