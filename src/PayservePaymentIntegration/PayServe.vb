Namespace PayservePaymentIntegration
    ''' <summary>
    ''' Carries one card payment request. Every property is a plain get and set over its backing
    ''' field, so the only behaviour lies in the field initializers, which fix what an untouched
    ''' instance holds.
    ''' </summary>
    Public NotInheritable Class RequestInfo
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so callers can read CustomerName and
        ''' LocationName without a null check.
        ''' </summary>
        Private _CustomerName As String = String.Empty
        Public Property CustomerName() As String
            Get
                Return Me._CustomerName
            End Get
            Set(ByVal value As String)
                Me._CustomerName = value
            End Set
        End Property
        Private _LocationName As String = String.Empty
        Public Property LocationName() As String
            Get
                Return Me._LocationName
            End Get
            Set(ByVal value As String)
                Me._LocationName = value
            End Set
        End Property
        ''' <summary>
        ''' There is no initializer, so until set this holds the enum's zero value; CurrencyCode,
        ''' SchemeType and Versions start the same way.
        ''' </summary>
        Private _ApacsMessageType As PayServeEnums.ApacsMessageType
        Public Property ApacsMessageType() As PayServeEnums.ApacsMessageType
            Get
                Return Me._ApacsMessageType
            End Get
            Set(ByVal value As PayServeEnums.ApacsMessageType)
                Me._ApacsMessageType = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to the local time at which the instance was constructed, not the time the
        ''' request is sent; ExpiryDate below starts the same way.
        ''' </summary>
        Private _TransactionDate As Date = Date.Now
        Public Property TransactionDate() As DateTime
            Get
                Return Me._TransactionDate
            End Get
            Set(ByVal value As DateTime)
                Me._TransactionDate = value
            End Set
        End Property
        Private _Amount As Decimal = 0
        Public Property Amount() As Decimal
            Get
                Return Me._Amount
            End Get
            Set(ByVal value As Decimal)
                Me._Amount = value
            End Set
        End Property
        Private _CurrencyCode As PayServeEnums.CurrencyCode
        Public Property CurrencyCode() As PayServeEnums.CurrencyCode
            Get
                Return Me._CurrencyCode
            End Get
            Set(ByVal value As PayServeEnums.CurrencyCode)
                Me._CurrencyCode = value
            End Set
        End Property
        ''' <summary>
        ''' One Random is shared by all instances, because a new Random per instance could be seeded
        ''' from the same clock tick and repeat its numbers. The SyncLock is needed because Random
        ''' is not safe for concurrent calls.
        ''' </summary>
        Private Shared ReadOnly _ReferenceRandom As New Random()
        Private Shared Function NextClientReference() As String
            SyncLock _ReferenceRandom
                ' Next() returns a non-negative Integer below Integer.MaxValue, so the reference
                ' is 1 to 10 decimal digits with no padding; for example, 48213 becomes "48213".
                Return _ReferenceRandom.Next().ToString()
            End SyncLock
        End Function
        ''' <summary>
        ''' Each new RequestInfo draws its reference during construction, and assigning
        ''' ClientReference afterwards simply replaces it.
        ''' </summary>
        Private _ClientReference As String = NextClientReference()
        Public Property ClientReference() As String
            Get
                Return Me._ClientReference
            End Get
            Set(ByVal value As String)
                Me._ClientReference = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the card number text exactly as assigned and starts as an empty string.
        ''' </summary>
        Private _PAN As String = String.Empty
        Public Property PAN() As String
            Get
                Return Me._PAN
            End Get
            Set(ByVal value As String)
                Me._PAN = value
            End Set
        End Property
        Private _ExpiryDate As Date = Date.Now
        Public Property ExpiryDate() As DateTime
            Get
                Return Me._ExpiryDate
            End Get
            Set(ByVal value As DateTime)
                Me._ExpiryDate = value
            End Set
        End Property
        ''' <summary>
        ''' Nothing marks the start date as absent. IssueNumber and SecurityData use Nullable the
        ''' same way, so check HasValue before reading Value.
        ''' </summary>
        Private _StartDate As Nullable(Of DateTime)
        Public Property StartDate() As Nullable(Of DateTime)
            Get
                Return Me._StartDate
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Me._StartDate = value
            End Set
        End Property
        Private _IssueNumber As Nullable(Of Integer)
        Public Property IssueNumber() As Nullable(Of Integer)
            Get
                Return Me._IssueNumber
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Me._IssueNumber = value
            End Set
        End Property
        Private _SchemeType As PayServeEnums.SchemeType
        Public Property SchemeType() As PayServeEnums.SchemeType
            Get
                Return Me._SchemeType
            End Get
            Set(ByVal value As PayServeEnums.SchemeType)
                Me._SchemeType = value
            End Set
        End Property
        Private _SecurityData As Nullable(Of Integer)
        Public Property SecurityData() As Nullable(Of Integer)
            Get
                Return Me._SecurityData
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Me._SecurityData = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the name fields, AddressNumerics and PostCodeNumerics have no initializer, so
        ''' they start as Nothing rather than an empty string.
        ''' </summary>
        Private _AddressNumerics As String
        Public Property AddressNumerics() As String
            Get
                Return Me._AddressNumerics
            End Get
            Set(ByVal value As String)
                Me._AddressNumerics = value
            End Set
        End Property
        Private _PostCodeNumerics As String
        Public Property PostCodeNumerics() As String
            Get
                Return Me._PostCodeNumerics
            End Get
            Set(ByVal value As String)
                Me._PostCodeNumerics = value
            End Set
        End Property
        Private _Versions As PayServeEnums.Versions
        Public Property Versions() As PayServeEnums.Versions
            Get
                Return Me._Versions
            End Get
            Set(ByVal value As PayServeEnums.Versions)
                Me._Versions = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Groups the results of one payment call. Each nested result object is created with the
    ''' instance, so callers can set or read its ResponseCode and ResponseMessage without first
    ''' assigning one.
    ''' </summary>
    Public NotInheritable Class ResponseInfo
        Private _PayServeResponseObject As New PayServeResponse
        Public Property PayServeResponseObject() As PayServeResponse
            Get
                Return Me._PayServeResponseObject
            End Get
            Set(ByVal value As PayServeResponse)
                Me._PayServeResponseObject = value
            End Set
        End Property
        ''' <summary>
        ''' TransactionReference and AuthCode start as empty strings, so an unfilled reply reads as
        ''' "" rather than Nothing.
        ''' </summary>
        Private _TransactionReference As String = String.Empty
        Public Property TransactionReference() As String
            Get
                Return Me._TransactionReference
            End Get
            Set(ByVal value As String)
                Me._TransactionReference = value
            End Set
        End Property
        Private _AuthCode As String = String.Empty
        Public Property AuthCode() As String
            Get
                Return Me._AuthCode
            End Get
            Set(ByVal value As String)
                Me._AuthCode = value
            End Set
        End Property
        Private _SecurityCodeResultObject As New SecurityCodeResult
        Public Property SecurityCodeResultObject() As SecurityCodeResult
            Get
                Return Me._SecurityCodeResultObject
            End Get
            Set(ByVal value As SecurityCodeResult)
                Me._SecurityCodeResultObject = value
            End Set
        End Property
        Private _AddressNumericsResultObject As New AddressNumericsResult
        Public Property AddressNumericsResultObject() As AddressNumericsResult
            Get
                Return Me._AddressNumericsResultObject
            End Get
            Set(ByVal value As AddressNumericsResult)
                Me._AddressNumericsResultObject = value
            End Set
        End Property
        ''' <summary>
        ''' The property is spelled Postcode while its type is spelled PostCode, so reflection or
        ''' serialization uses the property's spelling.
        ''' </summary>
        Private _PostcodeNumericsResultObject As New PostCodeNumericsResult
        Public Property PostcodeNumericsResultObject() As PostCodeNumericsResult
            Get
                Return Me._PostcodeNumericsResultObject
            End Get
            Set(ByVal value As PostCodeNumericsResult)
                Me._PostcodeNumericsResultObject = value
            End Set
        End Property
        ''' <summary>
        ''' Pairs a numeric code with its text. The fields are Protected, so the derived result
        ''' classes below can also set them directly.
        ''' </summary>
        Public Class PayServeResponse
            ''' <summary>
            ''' UInt16 limits codes to the range 0 through 65535. A new instance reports 0 and a
            ''' Nothing message until set.
            ''' </summary>
            Protected _ResponseCode As UInt16
            Public Property ResponseCode() As UInt16
                Get
                    Return Me._ResponseCode
                End Get
                Set(ByVal value As UInt16)
                    Me._ResponseCode = value
                End Set
            End Property
            Protected _ResponseMessage As String
            Public Property ResponseMessage() As String
                Get
                    Return Me._ResponseMessage
                End Get
                Set(ByVal value As String)
                    Me._ResponseMessage = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' The three derived classes add no members and differ only by type, which lets a caller
        ''' tell which check a code belongs to.
        ''' </summary>
        Public Class SecurityCodeResult
            Inherits PayServeResponse
        End Class
        Public Class AddressNumericsResult
            Inherits PayServeResponse
        End Class
        Public Class PostCodeNumericsResult
            Inherits PayServeResponse
        End Class
        Private _TerminalId As Integer
        Public Property TerminalId() As Integer
            Get
                Return Me._TerminalId
            End Get
            Set(ByVal value As Integer)
                Me._TerminalId = value
            End Set
        End Property
        ''' <summary>
        ''' Unsigned 16-bit, so it holds 0 to 65535; converting a larger value such as 70000 raises
        ''' OverflowException under VB's default overflow checking.
        ''' </summary>
        Private _MessageNumber As UInt16
        Public Property MessageNumber() As UInt16
            Get
                Return Me._MessageNumber
            End Get
            Set(ByVal value As UInt16)
                Me._MessageNumber = value
            End Set
        End Property
    End Class
End Namespace
