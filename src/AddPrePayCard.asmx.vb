Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports torriZa.EventManagement
Imports torriZa.BO
Imports System.Xml.Serialization
Imports torriZa.Utility

''' <summary>
''' Publishes one SOAP operation, addPrePayCard, which hands the whole request to Bo_PrePayCard and
''' relays that class's result. The namespace URI only qualifies the element names in the generated
''' contract and is never fetched.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.torriZa.example/", Description:="This web service contains the function to add new Pre Pay Card.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class AddPrePayCard
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' The method runs in three steps. It attaches the deserialized request to a new Bo_PrePayCard,
    ''' calls its AddPrePayCard, and then returns the object the business class exposes as
    ''' addPrePayResponseInfo. An exception thrown inside the Try comes back as ErrorCode and
    ''' ErrorMessage on a normal response rather than as a SOAP fault, so callers must check those
    ''' fields.
    ''' </summary>
    <WebMethod(Description:="Receives RequestInfo class object who contains all values need to add new Pre Pay Card,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")> _
    Public Function addPrePayCard(ByVal objRequest As addPrePayRequestInfo) As addPrePayResponseInfo
        ' Created up front so the Catch branch has an object to fill in. On success this instance
        ' is discarded and replaced by the business object's own response.
        Dim objResponse As New addPrePayResponseInfo()
        Dim objPrePayCard As New Bo_PrePayCard()

        With objPrePayCard

            ' The request must be assigned before AddPrePayCard runs, because that method takes no
            ' arguments. This assignment sits outside the Try, so an exception raised while
            ' setting it is not converted into ErrorCode and ErrorMessage.
            .addPrePayRequestInfo = objRequest

            Try
                .AddPrePayCard()
                ' The business object's response instance is returned as it is, not copied, so
                ' whatever ErrorCode, ErrorMessage and ID it set reach the caller unchanged. If
                ' that property is Nothing, the web method returns Nothing.
                objResponse = objPrePayCard.addPrePayResponseInfo
            Catch ex As Exception
                ' Err.Number is the Visual Basic error number recorded for the caught exception.
                ' It is an Integer, and assigning it to the String property converts it, so 5
                ' becomes "5". ID is left at 0 on this path.
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message
            End Try

        End With
        ' Only the local reference is released. The response taken from the business object stays
        ' reachable through objResponse.
        objPrePayCard = Nothing

        Return objResponse

    End Function

End Class

''' <summary>
''' XmlRoot fixes the root element name and each XmlElement fixes a property's element name.
''' Renaming a property in code therefore leaves the wire format alone, but editing an attribute
''' string changes the contract.
''' </summary>
<XmlRoot("addPrePayRequestInfo")> _
Public Class addPrePayRequestInfo
    ''' <summary>
    ''' XmlSerializer builds the object with the default constructor and sets only the elements
    ''' present in the request. For any omitted element, these initializers are the values the
    ''' business code receives: empty strings rather than Nothing, and zeros for numbers.
    ''' </summary>
    Dim _nveCardNumber As String = String.Empty
    Dim _intOrganisationID As Integer = 0
    Dim _intStageID As Integer = 0
    ''' <summary>
    ''' Declared Integer although the other nv-prefixed fields are String, so this element must
    ''' carry a whole number or deserialization fails.
    ''' </summary>
    Dim _nvStatusType As Integer = 0
    Dim _monAdditionalCharges As Decimal = Decimal.Zero
    Dim _monAdditionalTaxCharges As Decimal = Decimal.Zero
    Dim _monAmount As Decimal = Decimal.Zero
    Dim _monBalance As Decimal = Decimal.Zero
    Dim _intAttendantID As Integer = 0
    Dim _strNotes As String = String.Empty
    ''' <summary>
    ''' This field is separate from _intCardTypeID further down, and each maps to its own element. A
    ''' caller that sends only one of them leaves the other at 0.
    ''' </summary>
    Dim _inteCardTypeID As Integer = 0
    Dim _Name As String = String.Empty
    Dim _Phone As String = String.Empty
    Dim _Nationality As String = String.Empty
    Dim _Language As String = String.Empty
    ''' <summary>
    ''' The only non-empty default in this class. A request without nvLocaleID arrives with "en".
    ''' </summary>
    Dim _nvLocaleID As String = "en"
    Dim _intPaymentTypeID As Integer = 0
    Dim _intSourceTypeID As Integer = 0
    Dim _nvCarNumber As String = String.Empty
    Dim _intCardTypeID As Integer = 0
    Dim _nvAuthCode As String = String.Empty
    Dim _nvChequeNumber As String = String.Empty
    ''' <summary>
    ''' These three fields have no initializer. When their elements are omitted, _inteCardID and
    ''' _intLocationID stay 0 and _dtPaymentDate stays DateTime.MinValue.
    ''' </summary>
    Dim _inteCardID As Integer
    Dim _dtPaymentDate As DateTime
    Dim _intLocationID As Integer

    <XmlElement("intLocationID")> Public Property intLocationID() As Integer
        Get
            Return _intLocationID
        End Get
        Set(ByVal Value As Integer)
            _intLocationID = Value
        End Set
    End Property
    ''' <summary>
    ''' The value is read and written in xsd:dateTime form. An omitted element leaves
    ''' DateTime.MinValue, not the current time.
    ''' </summary>
    <XmlElement("dtPaymentDate")> Public Property dtPaymentDate() As DateTime
        Get
            Return _dtPaymentDate
        End Get
        Set(ByVal Value As DateTime)
            _dtPaymentDate = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the value exactly as given. This class does no trimming, length check or
    ''' format check on the card number.
    ''' </summary>
    <XmlElement("nveCardNumber")> Public Property nveCardNumber() As String
        Get
            Return _nveCardNumber
        End Get
        Set(ByVal Value As String)

            _nveCardNumber = Value
        End Set
    End Property
    <XmlElement("intOrganisationID")> Public Property intOrganisationID() As Integer
        Get
            Return _intOrganisationID
        End Get
        Set(ByVal Value As Integer)
            _intOrganisationID = Value
        End Set
    End Property

    <XmlElement("intStageID")> Public Property intStageID() As Integer
        Get
            Return _intStageID
        End Get
        Set(ByVal Value As Integer)
            _intStageID = Value
        End Set
    End Property

    <XmlElement("nvStatusType")> Public Property nvStatusType() As Integer
        Get
            Return _nvStatusType
        End Get
        Set(ByVal Value As Integer)
            _nvStatusType = Value
        End Set
    End Property

    ''' <summary>
    ''' The four money values are Decimal and travel as xsd:decimal, so no binary floating-point
    ''' rounding is added in transit.
    ''' </summary>
    <XmlElement("monAdditionalCharges")> Public Property monAdditionalCharges() As Decimal
        Get
            Return _monAdditionalCharges
        End Get
        Set(ByVal Value As Decimal)
            _monAdditionalCharges = Value
        End Set
    End Property
    <XmlElement("monAdditionalTaxCharges")> Public Property monAdditionalTaxCharges() As Decimal
        Get
            Return _monAdditionalTaxCharges
        End Get
        Set(ByVal Value As Decimal)
            _monAdditionalTaxCharges = Value
        End Set
    End Property
    <XmlElement("monAmount")> Public Property monAmount() As Decimal
        Get
            Return _monAmount
        End Get
        Set(ByVal Value As Decimal)
            _monAmount = Value
        End Set
    End Property
    <XmlElement("monBalance")> Public Property monBalance() As Decimal
        Get
            Return _monBalance
        End Get
        Set(ByVal Value As Decimal)
            _monBalance = Value
        End Set
    End Property
    <XmlElement("intAttendantID")> Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property

    <XmlElement("strNotes")> Public Property strNotes() As String
        Get
            Return _strNotes
        End Get
        Set(ByVal Value As String)
            _strNotes = Value
        End Set
    End Property
    <XmlElement("inteCardTypeID")> Public Property inteCardTypeID() As Integer
        Get
            Return _inteCardTypeID
        End Get
        Set(ByVal Value As Integer)
            _inteCardTypeID = Value
        End Set
    End Property

    <XmlElement("Name")> Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    <XmlElement("Phone")> Public Property Phone() As String
        Get
            Return _Phone
        End Get
        Set(ByVal Value As String)
            _Phone = Value
        End Set
    End Property

    <XmlElement("Nationality")> Public Property Nationality() As String
        Get
            Return _Nationality
        End Get
        Set(ByVal Value As String)
            _Nationality = Value
        End Set
    End Property

    <XmlElement("Language")> Public Property Language() As String
        Get
            Return _Language
        End Get
        Set(ByVal Value As String)
            _Language = Value
        End Set
    End Property

    <XmlElement("nvLocaleID")> Public Property nvLocaleID() As String
        Get
            Return _nvLocaleID
        End Get
        Set(ByVal Value As String)
            _nvLocaleID = Value
        End Set
    End Property

    <XmlElement("intPaymentTypeID")> Public Property intPaymentTypeID() As Integer
        Get
            Return _intPaymentTypeID
        End Get
        Set(ByVal Value As Integer)
            _intPaymentTypeID = Value
        End Set
    End Property

    <XmlElement("intSourceTypeID")> Public Property intSourceTypeID() As Integer
        Get
            Return _intSourceTypeID
        End Get
        Set(ByVal Value As Integer)
            _intSourceTypeID = Value
        End Set
    End Property

    <XmlElement("nvCarNumber")> Public Property nvCarNumber() As String
        Get
            Return _nvCarNumber
        End Get
        Set(ByVal Value As String)
            _nvCarNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' This is a distinct element from inteCardTypeID above. Setting one has no effect on the
    ''' other.
    ''' </summary>
    <XmlElement("intCardTypeID")> Public Property intCardTypeID() As Integer
        Get
            Return _intCardTypeID
        End Get
        Set(ByVal Value As Integer)
            _intCardTypeID = Value
        End Set
    End Property

    <XmlElement("nvAuthCode")> Public Property nvAuthCode() As String
        Get
            Return _nvAuthCode
        End Get
        Set(ByVal Value As String)
            _nvAuthCode = Value
        End Set
    End Property

    <XmlElement("nvChequeNumber")> Public Property nvChequeNumber() As String
        Get
            Return _nvChequeNumber
        End Get
        Set(ByVal Value As String)
            _nvChequeNumber = Value
        End Set
    End Property

    <XmlElement("inteCardID")> Public Property inteCardID() As Integer
        Get
            Return _inteCardID
        End Get
        Set(ByVal Value As Integer)
            _inteCardID = Value
        End Set
    End Property
End Class

''' <summary>
''' ErrorCode and ErrorMessage have no initializer, so they stay Nothing unless set. XmlSerializer
''' omits Nothing strings by default, so a response with neither set carries no error elements.
''' </summary>
<XmlRoot("addPrePayResponseInfo")> Public Class addPrePayResponseInfo

    Private _ErrorCode As String
    Private _ErrorMessage As String
    ''' <summary>
    ''' Defaults to 0 and changes only if the business object sets it. Error responses built by the
    ''' Catch branch always carry ID 0.
    ''' </summary>
    Private _ID As Integer


    <XmlElement("ErrorCode")> Public Property ErrorCode() As String

        Get
            Return _ErrorCode
        End Get

        Set(ByVal Value As String)
            _ErrorCode = Value
        End Set

    End Property

    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String

        Get
            Return _ErrorMessage
        End Get

        Set(ByVal Value As String)
            _ErrorMessage = Value
        End Set

    End Property
    <XmlElement("ID")> Public Property ID() As Integer

        Get
            Return _ID

        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property
End Class
