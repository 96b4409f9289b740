' Exposes a single SOAP web method that passes a scratch card request to a BO_ScratchCard business
' object and returns that object's result. The deserialized AddScratchCardRequestInfo is placed on
' the object and AddScratchCard is called. On success, the method returns the object's own
' scratchCardResponseInfo, so intSaleID and the outcome fields arrive as the business object left
' them. If an exception is thrown inside the Try, the method instead returns its locally built
' response, holding the Visual Basic error number and the exception message, with intSaleID still
' 0.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Reply sent to the client. intSaleID is an Integer, so XmlSerializer always writes it, and it
''' reads 0 whenever nothing assigned it, as on the error path of the web method.
''' </summary>
<System.Xml.Serialization.XmlRoot("AddScratchCardResponseInfo")>
Public Class AddScratchCardResponseInfo

    Private _ErrorCode As String

    Private _ErrorMessage As String


    ''' <summary>
    ''' Sale ID
    ''' </summary>
    Private _intSaleID As Integer
    <System.Xml.Serialization.XmlElementAttribute("intSaleID")>
    Public Property intSaleID() As Integer
        Get
            Return Me._intSaleID
        End Get
        Set(ByVal value As Integer)
            Me._intSaleID = value
        End Set
    End Property
    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode() As String
        Get
            Return Me._ErrorCode
        End Get
        Set
            Me._ErrorCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            Me._ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Both strings start empty rather than Nothing so that XmlSerializer writes ErrorCode and
    ''' ErrorMessage elements even when no error was reported; a Nothing string would be left out of
    ''' the XML.
    ''' </summary>
    Public Sub New()

        ErrorCode = ""
        ErrorMessage = ""
    End Sub
End Class

''' <summary>
''' Request body filled by XmlSerializer. No property validates its value, so a negative
''' intNoOfBooks, or a monBalance larger than monTotal, is passed to the business object as
''' received. Value types missing from the XML keep their defaults, such as 0 for the IDs and False
''' for isPaid.
''' </summary>
<System.Xml.Serialization.XmlRoot("AddScratchCardRequestInfo")>
Public Class AddScratchCardRequestInfo

    Private _strOperation As String

    Private _intOrganisationID As Integer

    Private _intContactID As Integer

    Private _intAttendantID As Integer

    Private _intStageID As Integer

    Private _nvLocaleID As String

    Private _intNoOfBooks As Integer

    Private _ScratchTypeId As Integer

    ''' <summary>
    ''' As a value type, dtDateIssued becomes Date.MinValue when its element is absent, never
    ''' Nothing. A receiver cannot tell an omitted date from that minimum value.
    ''' </summary>
    Private _dtDateIssued As Date

    Private _ntxtNotes As String
    Private _monBalance As Double
    Private _monTotal As Double

    ''' <summary>
    ''' isPaid is stored apart from monBalance and monTotal, and this class does not derive one from
    ''' the others, so a request may mark isPaid True with a nonzero balance.
    ''' </summary>
    Private _isPaid As Boolean

    Private _intReasonId As Integer
    ''' <summary>
    ''' Receipt Number
    ''' </summary>
    Private _nvReceiptNumber As String
    ''' <summary>
    ''' Name
    ''' </summary>
    Private _nvName As String
    ''' <summary>
    ''' Scratch Sales Number
    ''' </summary>
    Private _nvScratchSalesNumber As String

    ''' <summary>
    ''' Scratch Card Books
    ''' </summary>
    Private _nvScratchCardBooks As String

    Private _nvDocumentList As String

    <System.Xml.Serialization.XmlElementAttribute("nvDocumentList")>
    Public Property nvDocumentList() As String
        Get
            Return Me._nvDocumentList
        End Get
        Set(ByVal value As String)
            Me._nvDocumentList = value
        End Set
    End Property


    <System.Xml.Serialization.XmlElementAttribute("isPaid")>
    Public Property isPaid() As Boolean
        Get
            Return Me._isPaid
        End Get
        Set
            Me._isPaid = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("monTotal")>
    Public Property monTotal() As Double
        Get
            Return Me._monTotal
        End Get
        Set
            Me._monTotal = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("monBalance")>
    Public Property monBalance() As Double
        Get
            Return Me._monBalance
        End Get
        Set
            Me._monBalance = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("dtDateIssued")>
    Public Property dtDateIssued() As Date
        Get
            Return Me._dtDateIssued
        End Get
        Set
            Me._dtDateIssued = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intReasonId")>
    Public Property intReasonId() As Integer
        Get
            Return Me._intReasonId
        End Get
        Set
            Me._intReasonId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("ScratchTypeId")>
    Public Property ScratchTypeId() As Integer
        Get
            Return Me._ScratchTypeId
        End Get
        Set
            Me._ScratchTypeId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intAttendantID")>
    Public Property intAttendantID() As Integer
        Get
            Return Me._intAttendantID
        End Get
        Set
            Me._intAttendantID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intStageID")>
    Public Property intStageID() As Integer
        Get
            Return Me._intStageID
        End Get
        Set
            Me._intStageID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>
    Public Property nvLocaleID() As String
        Get
            Return Me._nvLocaleID
        End Get
        Set
            Me._nvLocaleID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("ntxtNotes")>
    Public Property ntxtNotes() As String
        Get
            Return Me._ntxtNotes
        End Get
        Set
            Me._ntxtNotes = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvReceiptNumber")>
    Public Property nvReceiptNumber() As String
        Get
            Return Me._nvReceiptNumber
        End Get
        Set
            Me._nvReceiptNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvName")>
    Public Property nvName() As String
        Get
            Return Me._nvName
        End Get
        Set
            Me._nvName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvScratchSalesNumber")>
    Public Property nvScratchSalesNumber() As String
        Get
            Return Me._nvScratchSalesNumber
        End Get
        Set
            Me._nvScratchSalesNumber = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("nvScratchCardBooks")>
    Public Property nvScratchCardBooks() As String
        Get
            Return Me._nvScratchCardBooks
        End Get
        Set
            Me._nvScratchCardBooks = value
        End Set
    End Property


    <System.Xml.Serialization.XmlElementAttribute("intNoOfBooks")>
    Public Property intNoOfBooks() As Integer
        Get
            Return Me._intNoOfBooks
        End Get
        Set
            Me._intNoOfBooks = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intContactID")>
    Public Property intContactID() As Integer
        Get
            Return Me._intContactID
        End Get
        Set
            Me._intContactID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("intOrganisationID")>
    Public Property intOrganisationID() As Integer
        Get
            Return Me._intOrganisationID
        End Get
        Set
            Me._intOrganisationID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("strOperation")>
    Public Property strOperation() As String
        Get
            Return Me._strOperation
        End Get
        Set
            Me._strOperation = value
        End Set
    End Property

    ''' <summary>
    ''' Needed by XmlSerializer; unlike the response class's constructor, this one leaves every
    ''' string member Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
End Class

''' <summary>
''' The Namespace qualifies the SOAP elements, and BasicProfile1_1 makes ASP.NET check WS-I Basic
''' Profile 1.1 conformance; changing the namespace breaks existing client proxies.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.enforcement.example/", Description:="This web service contains the function to Add details to Scratch Card."),
 System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1),
 Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Public Class AddScratchCard
    Inherits System.Web.Services.WebService

    <System.Web.Services.WebMethod(Description:=
        "Receives RequestInfo class object who contains required information to add update contact," +
        "In return it will send ResponseInfo class object which will tell whether an operation is successfull ," +
        "if not it will return errorCode and errorMessage.")>
    Public Function AddScratchCard(ByVal objRequest As AddScratchCardRequestInfo) As AddScratchCardResponseInfo
        Dim objResponse As New AddScratchCardResponseInfo
        Dim objAddScratchCard As New torriZa.BO.BO_ScratchCard
        With objAddScratchCard
            ' The request is set before AddScratchCard runs because the call takes no arguments.
            ' This line is outside the Try, so a failure in the setter reaches the client as a
            ' SOAP fault instead of an error response.
            .scratchCardRequestInfo = objRequest
            Try
                .AddScratchCard()
                ' If scratchCardResponseInfo is Nothing, this line throws a
                ' NullReferenceException, and the Catch returns that exception's message in the
                ' local response.
                objResponse.ErrorCode = objAddScratchCard.scratchCardResponseInfo.ErrorCode
                objResponse.ErrorMessage = objAddScratchCard.scratchCardResponseInfo.ErrorMessage
                ' The local response is replaced by the business object's own response, so the
                ' method returns exactly what BO_ScratchCard filled in, including intSaleID, not
                ' just the two fields copied above.
                objResponse = objAddScratchCard.scratchCardResponseInfo
            Catch ex As Exception

                ' Reached only on an exception, so the response is still the one created at the
                ' top and intSaleID stays 0. Err.Number, filled by the Visual Basic runtime from
                ' the exception, is converted to text for ErrorCode, so 5 becomes "5".
                objResponse.ErrorCode = Err.Number
                objResponse.ErrorMessage = ex.Message

            End Try
        End With
        ' Only the local reference is cleared; no Dispose is called.
        objAddScratchCard = Nothing

        Return objResponse
    End Function

End Class
