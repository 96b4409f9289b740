<System.Xml.Serialization.XmlRootAttribute("RenewPermitRequestInfo")>
Public Class RenewPermitRequestInfo

	''' <summary>
	''' The backing fields are nullable, so they can hold "not yet assigned", but the public
	''' properties expose plain Date.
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
	<System.Xml.Serialization.XmlElementAttribute("dtIssueDate")>
	Public Property dtIssueDate As Date?
	<System.Xml.Serialization.XmlElementAttribute("intPermitID")>
	Public Property intPermitID As Integer
	<System.Xml.Serialization.XmlElementAttribute("intAttendantID")>
	Public Property intAttendantID As Integer
	<System.Xml.Serialization.XmlElementAttribute("strReg")>
	Public Property strReg As String

	''' <summary>
	''' The setter always stores a value, so after any assignment the getter cannot throw.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute("dtValidUntil")>
	Public Property dtValidUntil As Date
		Get
			' Reading this before a value has been assigned throws InvalidOperationException,
			' because Value is taken from an empty Nullable.
			Return _dtValidUntil.Value
		End Get
		Set(value As Date)
			_dtValidUntil = value
		End Set
	End Property

	''' <summary>
	''' This follows the same rule as dtValidUntil: the getter throws until dtDOA has been assigned.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute("dtDOA")>
	Public Property dtDOA As Date
		Get
			Return _dtDOA.Value
		End Get
		Set(value As Date)
			_dtDOA = value
		End Set
	End Property

	<System.Xml.Serialization.XmlElementAttribute("strNotes")>
	Public Property strNotes As String
	<System.Xml.Serialization.XmlElementAttribute("strEventNotes")>
	Public Property strEventNotes As String
	<System.Xml.Serialization.XmlElementAttribute("intNewStageId")>
	Public Property intNewStageId As Integer
	<System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>
	Public Property nvLocaleID As String

End Class
