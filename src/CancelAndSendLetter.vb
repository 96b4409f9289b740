Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports torriZa.BO


'This is main class to CancelAndSendLetter
<System.Web.Services.WebService(Namespace:="http://www.enforcement.example/", Description:="This web service contains the function to Cancel and Send Letter.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class CancelAndSendLetter
    Inherits System.Web.Services.WebService


    'cancelAndSendLetter Function
    'Accepts cancelAndSendLetterRequestInfo class object who contains required information to CancelAndSendLetter.
    'In return it will send cancelAndSendLetterResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.
    'You can handle errors by Error Code (use Error Code to display error message)
    <WebMethod(Description:="Receives RequestInfo class object who contains required information to cancel And Send Letter,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function cancelAndSendLetter(objRequest As cancelAndSendLetterRequestInfo) As cancelAndSendLetterResponseInfo
        ' Built before the Try so the Catch branch has an object to fill. Its constructor starts
        ' ErrorCode and ErrorMessage as empty strings, and both branches below overwrite them.
        Dim Response As New cancelAndSendLetterResponseInfo
        ' A new business object is created on every call, so no state carries over between
        ' requests. It takes its input through a property rather than a method argument.
        Dim bo As New torriZa.BO.BO_Ticket
        With bo
            ' This must come before the call on the next line, because the business object reads
            ' the whole request, including the driver name and address fields, from this property.
            .cancelAndSendLetterRequestInfo = objRequest
            Try
                ' The outcome comes back through bo.cancelAndSendLetterResponseInfo rather than a
                ' return value. If this throws, both assignments below are skipped and control
                ' goes straight to the Catch.
                .cancelandSendLetter()
                ' Only the two error fields are copied into the local response. This read is
                ' inside the Try, so if the business object left its result object unset, the
                ' resulting exception is caught below and reported like any other failure instead
                ' of escaping the web method.
                Response.ErrorCode = bo.cancelAndSendLetterResponseInfo.ErrorCode
                Response.ErrorMessage = bo.cancelAndSendLetterResponseInfo.ErrorMessage

            Catch ex As Exception
                ' Inside a VB Catch block the Err object reflects the caught exception, so its
                ' Number, converted to text, becomes the code. Clients therefore get a code in the
                ' same field whether the failure came from the business logic or from an
                ' exception.
                Response.ErrorCode = CStr(Err.Number)
                Response.ErrorMessage = ex.Message ' This may not be a centrally Logged
            End Try
        End With
        ' This clears only the local reference. The response returned below holds just the copied
        ' strings and has no link back to the business object.
        bo = Nothing

        Return Response
    End Function
End Class

'cancelAndSendLetterResponseInfo Class
'Please use this class to return information.
'This class is used by CancelAndSendLetter Method.
<System.Xml.Serialization.XmlRoot("cancelTicketResponseInfo")>
Public Class cancelAndSendLetterResponseInfo

    ''' <summary>
    ''' The element name string fixes the wire format. Editing it changes what clients must read,
    ''' while renaming the property alone does not. The root name declared for this class is
    ''' cancelTicketResponseInfo, not the class name, and XmlSerializer uses that name when the
    ''' object is serialized as a root.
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
    ''' Starting both fields as empty strings means XmlSerializer writes both elements, as empty
    ''' elements, even when nothing else sets them. A string left as Nothing would be omitted from
    ''' the output instead.
    ''' </summary>
    Public Sub New()


        ErrorCode = ""
        ErrorMessage = ""
    End Sub


    ''' <summary>
    ''' These fields are private, so XmlSerializer ignores them and reads and writes only through
    ''' the public properties.
    ''' </summary>
    Private _ErrorCode As String
    Private _ErrorMessage As String
End Class


'cancelAndSendLetterRequestInfo Class
'Please use this class to Accept Information.
'This class is used by CancelAndSendLetter Method.
<System.Xml.Serialization.XmlRoot("cancelAndSendLetterRequestInfo")>
Public Class cancelAndSendLetterRequestInfo

    ''' <summary>
    ''' Integer elements left out of the request keep their default of 0, because the serializer
    ''' assigns only the properties whose elements are present. The value alone cannot show whether
    ''' the ID was absent or sent as 0.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("intTicketID")>
    Public Property intTicketID() As Integer
        Get
            Return _intTicketID
        End Get
        Set(ByVal value As Integer)
            _intTicketID = value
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

    <System.Xml.Serialization.XmlElement("intCancelReason")>
    Public Property intCancelReason() As Integer
        Get
            Return _intCancelReason
        End Get
        Set(ByVal value As Integer)
            _intCancelReason = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strAddNote")>
    Public Property strAddNote() As String
        Get
            Return _strAddNote
        End Get
        Set(ByVal value As String)
            _strAddNote = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime is a value type, so an omitted dtEventDateTime element leaves DateTime.MinValue
    ''' rather than Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("dtEventDateTime")>
    Public Property dtEventDateTime() As System.DateTime
        Get
            Return _dtEventDateTime
        End Get
        Set(ByVal value As System.DateTime)
            _dtEventDateTime = value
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

    ''' <summary>
    ''' No string field in this class has an initializer or a constructor assignment, so an omitted
    ''' element leaves its property as Nothing, not an empty string.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("strDriverCountry")>
    Public Property strDriverCountry() As String
        Get
            Return _strDriverCountry
        End Get
        Set(ByVal value As String)
            _strDriverCountry = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strDriverPostcode")>
    Public Property strDriverPostcode() As String
        Get
            Return _strDriverPostcode
        End Get
        Set(ByVal value As String)
            _strDriverPostcode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strDriverAddress5")>
    Public Property strDriverAddress5() As String
        Get
            Return _strDriverAddress5
        End Get
        Set(ByVal value As String)
            _strDriverAddress5 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strDriverAddress4")>
    Public Property strDriverAddress4() As String
        Get
            Return _strDriverAddress4
        End Get
        Set(ByVal value As String)
            _strDriverAddress4 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strDriverAddress3")>
    Public Property strDriverAddress3() As String
        Get
            Return _strDriverAddress3
        End Get
        Set(ByVal value As String)
            _strDriverAddress3 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strDriverAddress2")>
    Public Property strDriverAddress2() As String
        Get
            Return _strDriverAddress2
        End Get
        Set(ByVal value As String)
            _strDriverAddress2 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strDriverAddress1")>
    Public Property strDriverAddress1() As String
        Get
            Return _strDriverAddress1
        End Get
        Set(ByVal value As String)
            _strDriverAddress1 = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("strDriverName")>
    Public Property strDriverName() As String
        Get
            Return _strDriverName
        End Get
        Set(ByVal value As String)
            _strDriverName = value
        End Set
    End Property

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
    ''' These are the backing fields. Their declaration order has no effect on the XML, which is
    ''' built from the public properties and their attribute names.
    ''' </summary>
    Private _intTicketID As Integer
    Private _intAttendantID As Integer
    Private _intCancelReason As Integer
    Private _strAddNote As String
    Private _dtEventDateTime As System.DateTime
    Private _intStageID As Integer
    Private _strDriverName As String
    Private _strDriverAddress1 As String
    Private _strDriverAddress2 As String
    Private _strDriverAddress3 As String
    Private _strDriverAddress4 As String
    Private _strDriverAddress5 As String
    Private _strDriverPostcode As String
    Private _strDriverCountry As String
    Private _nvLocaleID As String
End Class
