'ChangePVTRemovalStageResponseInfo Class
'Please use this class to return information.
'This class is used by ChangePVTRemovalStage Method.
<System.Xml.Serialization.XmlRoot("ChangePVTRemovalStageResponseInfo")>
Public Class ChangePVTRemovalStageResponseInfo

    ''' <summary>
    ''' The ErrorCode and ErrorMessage element names match those on cancelAndSendLetterResponseInfo,
    ''' so a client can read errors from either response type the same way.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return _ErrorCode
        End Get
        Set(ByVal value As String)
            _ErrorCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Both properties start as empty strings so a serialized response always carries both
    ''' elements, even when no error was recorded. Left as Nothing, they would be omitted from the
    ''' XML.
    ''' </summary>
    Public Sub New()

        ErrorCode = ""
        ErrorMessage = ""
    End Sub


    ''' <summary>
    ''' These fields are not serialized directly. The two public properties above are the type's
    ''' only XML surface.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String
End Class

'ChangePVTRemovalStageRequestInfo Class
'Please use this class to Accept Information.
'This class is used by ChangePVTRemovalStage Method.
<System.Xml.Serialization.XmlRoot("ChangePVTRemovalStageRequestInfo")>
Public Class ChangePVTRemovalStageRequestInfo

    ''' <summary>
    ''' DateTime is a value type, so a request without a dtPoundChargeDate element leaves this at
    ''' DateTime.MinValue. An unsupplied date therefore reads as that value, never as Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("dtPoundChargeDate")>
    Public Property dtPoundChargeDate() As System.DateTime
        Get
            Return _dtPoundChargeDate
        End Get
        Set(ByVal value As System.DateTime)
            _dtPoundChargeDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intRVID")>
    Public Property intRVID() As Integer
        Get
            Return _intRVID
        End Get
        Set(ByVal value As Integer)
            _intRVID = value
        End Set
    End Property

    ''' <summary>
    ''' This free-text string has no initializer, so an absent sActionToTake element means Nothing,
    ''' not an empty string.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("sActionToTake")>
    Public Property sActionToTake() As String
        Get
            Return _sActionToTake
        End Get
        Set(ByVal value As String)
            _sActionToTake = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intPoundID")>
    Public Property intPoundID() As Integer
        Get
            Return _intPoundID
        End Get
        Set(ByVal value As Integer)
            _intPoundID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("nvBayNumber")>
    Public Property nvBayNumber() As String
        Get
            Return _nvBayNumber
        End Get
        Set(ByVal value As String)
            _nvBayNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Both the current stage (intStageID) and the new removal stage arrive on the same request.
    ''' The type itself does not check that they differ or that either is non-zero.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intNewRemovalStageID")>
    Public Property intNewRemovalStageID() As Integer
        Get
            Return _intNewRemovalStageID
        End Get
        Set(ByVal value As Integer)
            _intNewRemovalStageID = value
        End Set
    End Property

    ''' <summary>
    ''' Every Integer ID on this request, including intObjectID, intAttendantID and intPoundID,
    ''' reads as 0 when its element is missing.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intObjectID")>
    Public Property intObjectID() As Integer
        Get
            Return _intObjectID
        End Get
        Set(ByVal value As Integer)
            _intObjectID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal value As Integer)
            _intAttendantID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strNotes")>
    Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal value As String)
            _strNotes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal value As Integer)
            _intStageID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intReasonID")>
    Public Property intReasonID() As Integer
        Get
            Return _intReasonID
        End Get
        Set(ByVal value As Integer)
            _intReasonID = value
        End Set
    End Property

    ''' <summary>
    ''' The strStatus and strDescCol strings, like every other string here, have no initializer and
    ''' stay Nothing when the request omits them.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("strStatus")>
    Public Property strStatus() As String
        Get
            Return _strStatus
        End Get
        Set(ByVal value As String)
            _strStatus = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strDescCol")>
    Public Property strDescCol() As String
        Get
            Return _strDescCol
        End Get
        Set(ByVal value As String)
            _strDescCol = value
        End Set
    End Property

    ''' <summary>
    ''' A Boolean defaults to False when its element is omitted, so an absent bitPayment cannot be
    ''' told apart from an explicit false.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("bitPayment")>
    Public Property bitPayment() As Boolean
        Get
            Return _bitPayment
        End Get
        Set(ByVal value As Boolean)
            _bitPayment = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intEventDescID")>
    Public Property intEventDescID() As Integer
        Get
            Return _intEventDescID
        End Get
        Set(ByVal value As Integer)
            _intEventDescID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intEventTypeID")>
    Public Property intEventTypeID() As Integer
        Get
            Return _intEventTypeID
        End Get
        Set(ByVal value As Integer)
            _intEventTypeID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("intOperationID")>
    Public Property intOperationID() As Integer
        Get
            Return _intOperationID
        End Get
        Set(ByVal value As Integer)
            _intOperationID = value
        End Set
    End Property

    ''' <summary>
    ''' This uses the same nvLocaleID element name as the locale field on
    ''' cancelAndSendLetterRequestInfo.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal value As String)
            _nvLocaleID = value
        End Set
    End Property

    ''' <summary>
    ''' The backing fields are declared in a different order from the properties. Only the public
    ''' properties and their attribute names shape the XML.
    ''' </summary>
    Private _intObjectID As Integer
    Private _intAttendantID As Integer
    Private _strNotes As String
    Private _intStageID As Integer
    Private _intNewRemovalStageID As Integer
    Private _intPoundID As Integer
    Private _nvBayNumber As String
    Private _intReasonID As Integer
    Private _bitPayment As Boolean
    Private _strDescCol As String
    Private _intEventDescID As Integer
    Private _intEventTypeID As Integer
    Private _intOperationID As Integer
    Private _strStatus As String
    Private _nvLocaleID As String
    Private _intRVID As Integer
    Private _sActionToTake As String
    Private _dtPoundChargeDate As System.DateTime
End Class
