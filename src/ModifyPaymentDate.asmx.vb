' Exposes one web method that hands a payment-date change request to a business object and returns
' only an error code and message. The request carries the modified dates as a single string, plus
' ticket, attendant, stage, reason, event, source and locale details. The business object's own
' response is not returned; its two error fields are copied into a response built here. Exceptions
' from the call are turned into error fields, with the error number read through the qualified
' Information.Err.
Imports System.Web.Services
Imports torriZa.BO


<System.Xml.Serialization.XmlRootAttribute("ModifyPaymentDateResponseInfo")>
Public Class ModifyPaymentDateResponseInfo
    ''' <summary>
    ''' Empty defaults make both error elements appear in the XML even when nothing has failed.
    ''' </summary>
    Public Sub New()
        ErrorCode = ""
        ErrorMessage = ""
    End Sub
    <System.Xml.Serialization.XmlElementAttribute("ErrorCode")>
    Public Property ErrorCode As String
    <System.Xml.Serialization.XmlElementAttribute("ErrorMessage")>
    Public Property ErrorMessage As String
End Class

<System.Xml.Serialization.XmlRootAttribute("ModifyPaymentDateRequestInfo")>
Public Class ModifyPaymentDateRequestInfo

    <System.Xml.Serialization.XmlElementAttribute("strModifiedDates")>
    Public Property strModifiedDates As String

    <System.Xml.Serialization.XmlElementAttribute("intTicketID")>
    Public Property intTicketID As Integer
    <System.Xml.Serialization.XmlElementAttribute("intAttendantID")>
    Public Property intAttendantID As Integer
    <System.Xml.Serialization.XmlElementAttribute("strNotes")>
    Public Property strNotes As String
    ''' <summary>
    ''' Value-type members such as this date, the integers and bitPayment cannot be Nothing, so an
    ''' element missing from the request deserializes as DateTime.MinValue, 0 or False.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("dtEventDateTime")>
    Public Property dtEventDateTime As DateTime
    <System.Xml.Serialization.XmlElementAttribute("intStageID")>
    Public Property intStageID As Integer
    <System.Xml.Serialization.XmlElementAttribute("intReasonID")>
    Public Property intReasonID As Integer
    <System.Xml.Serialization.XmlElementAttribute("strStatus")>
    Public Property strStatus As String
    <System.Xml.Serialization.XmlElementAttribute("strDescCol")>
    Public Property strDescCol As String
    <System.Xml.Serialization.XmlElementAttribute("bitPayment")>
    Public Property bitPayment As Boolean
    <System.Xml.Serialization.XmlElementAttribute("intSourceType")>
    Public Property intSourceType As Integer
    <System.Xml.Serialization.XmlElementAttribute("intEventDescID")>
    Public Property intEventDescID As Integer
    <System.Xml.Serialization.XmlElementAttribute("intEventTypeID")>
    Public Property intEventTypeID As Integer
    <System.Xml.Serialization.XmlElementAttribute("intOperationID")>
    Public Property intOperationID As Integer
    <System.Xml.Serialization.XmlElementAttribute("nvSourceTypeDesc")>
    Public Property nvSourceTypeDesc As String
    <System.Xml.Serialization.XmlElementAttribute("nvLocaleID")>
    Public Property nvLocaleID As String
End Class


<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/",
    Description:="This web service contains the function to Add Notes  to selected PCN.")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class ModifyPaymentDate
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' This member hides Visual Basic's Err object inside the class, which is why the Catch below
    ''' has to write Information.Err.
    ''' </summary>
    Public Property Err As Object


    <WebMethod(Description:="Web service used to Add Notes for the PCN selected , that Receives RequestInfo class object who contains required information to add notes,In return it will send ResponseInfo class object which will tell whether an operation is successfull ,if not it will return errorCode and errorMessage.")>
    Public Function ModifyPaymentDates(ByVal objRequest As ModifyPaymentDateRequestInfo) As ModifyPaymentDateResponseInfo
        Dim objResponse As New ModifyPaymentDateResponseInfo()
        Dim bo As New torriZa.BO.BO_Object
        With bo
            ' The assignment sits outside the Try, so an exception here leaves the web method
            ' instead of being reported in the error fields.
            .modifyPaymentDateRequestInfo = objRequest
            Try
                .ModifyPaymentDates()
                ' The fields are copied rather than the object returned, so callers always get the
                ' response created above; if modifyPaymentDateResponseInfo is Nothing, the
                ' resulting NullReferenceException is caught and reported.
                objResponse.ErrorCode = bo.modifyPaymentDateResponseInfo.ErrorCode
                objResponse.ErrorMessage = bo.modifyPaymentDateResponseInfo.ErrorMessage
            Catch Exp As Exception
                ' Information.Err holds the number taken from the caught exception.
                objResponse.ErrorCode = CStr(Information.Err.Number)
                objResponse.ErrorMessage = Exp.Message
            End Try
        End With
        bo = Nothing
        Return objResponse
    End Function

End Class
