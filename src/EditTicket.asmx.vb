Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://www.torriZa.com/", Description:="This web service contains the functions to edit an existing Ticket.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class EditTicket
    Inherits System.Web.Services.WebService
    'Receives RequestInfo class object which contains required information to edit the ticket top pane. 
    'In return it will return ResponseInfo class object which will tell whether an operation was successfull, 
    'if not it will return ErrorCode and ErrorMessage.
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to edit the ticket top pane. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function EditTicketTopPane(ByVal objRequest As editTicketRequestInfo) As editTicketResponseInfo
        ' The response is created outside the Using block so it outlives the business object, and
        ' it is the only thing handed back to the caller.
        Dim objResponse As New editTicketResponseInfo
        ' A new BO_Ticket is created for each call, so no state carries over between requests.
        ' Using disposes it at End Using, even when an exception escapes the Try below.
        Using objTicket = New torriZa.BO.BO_Ticket
            With objTicket
                ' The caller's request object is passed as is to the business object, which reads
                ' the edit values from it. This assignment sits outside the Try, so an exception
                ' raised here reaches the caller as a SOAP fault rather than as ErrorCode and
                ' ErrorMessage.
                .editRequestInfo = objRequest
                Try
                    ' The edit call returns nothing. Its outcome is read from the business
                    ' object's editResponseInfo on the next lines, so it must be read after the
                    ' call and before the object is disposed.
                    .editTicketTopPane()
                    ' If editResponseInfo is Nothing, the NullReferenceException is caught below
                    ' and its message becomes the returned ErrorMessage.
                    objResponse.ErrorCode = objTicket.editResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objTicket.editResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' Inside a Catch, Visual Basic fills the Err object from the caught exception.
                    ' Err.Number is an Integer, and storing it in the String property gives its
                    ' decimal text: 5 becomes "5". The caller therefore gets either the business
                    ' object's own code or this number, never both.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        ' Returning after End Using is fine because both values were already copied into
        ' objResponse before the business object was disposed.
        Return objResponse
    End Function

    'Receives RequestInfo class object which contains required information to edit the ticket overview. 
    'In return it will return ResponseInfo class object which will tell whether an operation was successfull, 
    'if not it will return ErrorCode and ErrorMessage.
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to edit the ticket overview. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function EditTicketOverview(ByVal objRequest As editTicketRequestInfo) As editTicketResponseInfo
        ' Same flow as EditTicketTopPane: create the response, hand the request to a fresh
        ' disposable business object, run one edit, and copy its result.
        Dim objResponse As New editTicketResponseInfo
        Using objTicket = New torriZa.BO.BO_Ticket
            With objTicket
                .editRequestInfo = objRequest
                Try
                    ' Only the business method differs from the top-pane operation. Its outcome is
                    ' likewise read from editResponseInfo.
                    .editTicketOverview()
                    objResponse.ErrorCode = objTicket.editResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objTicket.editResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' Any exception from the edit or from reading its result is reported here as
                    ' the Err number and the exception message.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        Return objResponse
    End Function

    'Receives RequestInfo class object which contains required information to edit the ticket details. 
    'In return it will return ResponseInfo class object which will tell whether an operation was successfull, 
    'if not it will return ErrorCode and ErrorMessage.
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to edit the ticket details. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function EditTicketDetails(ByVal objRequest As editTicketRequestInfo) As editTicketResponseInfo
        ' Same pattern again, this time for the ticket details edit.
        Dim objResponse As New editTicketResponseInfo
        Using objTicket = New torriZa.BO.BO_Ticket
            With objTicket
                .editRequestInfo = objRequest
                Try
                    ' The details edit writes its outcome to the same editResponseInfo property
                    ' that the other operations read.
                    .editTicketDetails()
                    objResponse.ErrorCode = objTicket.editResponseInfo.ErrorCode
                    objResponse.ErrorMessage = objTicket.editResponseInfo.ErrorMessage
                Catch ex As Exception
                    ' A failing edit yields the Err number text in ErrorCode and the exception
                    ' text in ErrorMessage, as in the methods above.
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        Return objResponse
    End Function

    'Receives RequestInfo class object which contains required information to edit the ticket details. 
    'In return it will return ResponseInfo class object which will tell whether an operation was successfull, 
    'if not it will return ErrorCode and ErrorMessage.
    <WebMethod(Description:="Receives RequestInfo class object which contains required information to edit the ticket details. In return it will return ResponseInfo class object which will tell whether an operation was successfull, if not it will return ErrorCode and ErrorMessage.")>
    Public Function EditAllTicketDetails(ByVal objRequest As editTicketRequestInfo) As editTicketResponseInfo
        Dim objResponse As New editTicketResponseInfo
        Dim outstandingValue As String = String.Empty
        Dim piePoiTableHtml As String = String.Empty
        Dim isMarkStatusDecAccepted As Boolean
        isMarkStatusDecAccepted = True
        Using objTicket = New torriZa.BO.BO_Ticket
            With objTicket
                .editRequestInfo = objRequest
                Try

                    ' Runs the business object's full details edit, which is driven entirely by
                    ' the request set on editRequestInfo just above.
                    .EditAllTicketDetails()

                    ' Inside the With block, .editResponseInfo refers to the same objTicket
                    ' instance used by the other operations' explicit references.
                    objResponse.ErrorCode = .editResponseInfo.ErrorCode
                    objResponse.ErrorMessage = .editResponseInfo.ErrorMessage
                Catch ex As Exception
                    objResponse.ErrorCode = Err.Number
                    objResponse.ErrorMessage = ex.Message
                End Try
            End With
        End Using
        ' Returned after disposal of the business object, carrying only the two copied result
        ' fields.
        Return objResponse
    End Function
End Class

''' <summary>
''' XmlSerializer maps each child element to the property of the same name. For Nullable properties,
''' an absent element leaves Nothing, so "not supplied" can be told apart from a value. Absent
''' non-nullable Integer, Decimal or Boolean elements come through as 0 or False, and absent Date
''' elements as Date.MinValue.
''' </summary>
<XmlRoot("editTicketRequestInfo")> Public Class editTicketRequestInfo
    ''' <summary>
    ''' Nullable(Of DateTime) and Nullable(Of Date) are the same type in Visual Basic, so this field
    ''' behaves like the other nullable dates.
    ''' </summary>
    <XmlElement("dtDBExpiryDateTime")> Public Property dtDBExpiryDateTime() As Nullable(Of DateTime)
    <XmlElement("strDBSerialNumber")> Public Property strDBSerialNumber() As String
    ''' <summary>
    ''' A plain Decimal, so an omitted amount arrives as 0 and cannot be told apart from an explicit
    ''' zero.
    ''' </summary>
    <XmlElement("monPnDAmount")> Public Property monPnDAmount() As Decimal
    <XmlElement("dtPnDEndDateTime")> Public Property dtPnDEndDateTime() As Nullable(Of Date)
    <XmlElement("dtPnDStartDateTime")> Public Property dtPnDStartDateTime() As Nullable(Of Date)
    <XmlElement("strPnDSerialNumber")> Public Property strPnDSerialNumber() As String
    <XmlElement("boolTaxDisplayed")> Public Property boolTaxDisplayed() As Boolean
    ''' <summary>
    ''' Used by the business object to find the ticket being edited. If the element is omitted it
    ''' arrives as 0.
    ''' </summary>
    <XmlElement("intTicketID")> Public Property intTicketID() As Integer
    <XmlElement("nvTicketNumber")> Public Property nvTicketNumber() As String
    <XmlElement("nvWarningNoticeNumber")> Public Property nvWarningNoticeNumber() As String
    <XmlElement("nvReg")> Public Property nvReg() As String
    <XmlElement("nvMake")> Public Property nvMake() As String
    <XmlElement("nvModel")> Public Property nvModel() As String
    <XmlElement("nvColour")> Public Property nvColour() As String
    <XmlElement("intAttendantId")> Public Property intAttendantId() As Integer
    <XmlElement("intLocationId")> Public Property intLocationId() As Integer
    <XmlElement("intContraventionId")> Public Property intContraventionId() As Integer
    <XmlElement("nvSpecialIndicator")> Public Property nvSpecialIndicator() As String
    ''' <summary>
    ''' Nullable, so a caller can leave the priority unset instead of sending 0.
    ''' </summary>
    <XmlElement("intPriority")> Public Property intPriority() As Nullable(Of Integer)
    ''' <summary>
    ''' Non-nullable Date: when omitted, the value is Date.MinValue rather than Nothing.
    ''' </summary>
    <XmlElement("dtObservedFrom")> Public Property dtObservedFrom() As Date
    <XmlElement("intObservedMinutes")> Public Property intObservedMinutes() As Integer
    <XmlElement("nvAffixedVehicle")> Public Property nvAffixedVehicle() As String
    <XmlElement("dtDateandTimeIssued")> Public Property dtDateandTimeIssued() As Date
    <XmlElement("nvBitValues")> Public Property nvBitValues() As String
    <XmlElement("nvValvePosition")> Public Property nvValvePosition() As String
    <XmlElement("nvVehicleOwnerName")> Public Property nvVehicleOwnerName() As String
    <XmlElement("nvVehicleOwnerAddr1")> Public Property nvVehicleOwnerAddr1() As String
    <XmlElement("nvVehicleOwnerAddr2")> Public Property nvVehicleOwnerAddr2() As String
    <XmlElement("nvVehicleOwnerAddr3")> Public Property nvVehicleOwnerAddr3() As String
    <XmlElement("nvVehicleOwnerAddr4")> Public Property nvVehicleOwnerAddr4() As String
    <XmlElement("nvVehicleOwnerAddr5")> Public Property nvVehicleOwnerAddr5() As String
    <XmlElement("nvVehicleOwnerPostCode")> Public Property nvVehicleOwnerPostCode() As String
    <XmlElement("nvVehicleOwnerCountry")> Public Property nvVehicleOwnerCountry() As String
    <XmlElement("nvHandHeld")> Public Property nvHandHeld() As String
    <XmlElement("monContraventionCost")> Public Property monContraventionCost() As Decimal
    <XmlElement("monAdditionalCharge")> Public Property monAdditionalCharge() As Decimal
    <XmlElement("monBalanceOutstanding")> Public Property monBalanceOutstanding() As Decimal
    <XmlElement("intUserAssignedTo")> Public Property intUserAssignedTo() As Integer
    <XmlElement("intOrganisationID")> Public Property intOrganisationID() As Integer
    <XmlElement("intEZoneID")> Public Property intEZoneID() As Nullable(Of Integer)
    <XmlElement("dtTaxExpireDate")> Public Property dtTaxExpireDate() As Nullable(Of Date)
    <XmlElement("intTaxTypeID")> Public Property intTaxTypeID() As Nullable(Of Integer)
    <XmlElement("nvTaxNumber")> Public Property nvTaxNumber() As String
    ''' <summary>
    ''' The refund fields are nullable, so a request can omit refund data entirely.
    ''' </summary>
    <XmlElement("monRefundAmount")> Public Property monRefundAmount() As Nullable(Of Decimal)
    <XmlElement("dtRefundDate")> Public Property dtRefundDate() As Nullable(Of Date)
    <XmlElement("nvRefundChequeNumber")> Public Property nvRefundChequeNumber() As String
    <XmlElement("nvRefundContactName")> Public Property nvRefundContactName() As String
    <XmlElement("dtWriteOffDate")> Public Property dtWriteOffDate() As Nullable(Of Date)
    <XmlElement("intReasonID")> Public Property intReasonID() As Nullable(Of Integer)
    ''' <summary>
    ''' A plain Boolean, so an omitted element reads as False.
    ''' </summary>
    <XmlElement("bitIsPaid")> Public Property bitIsPaid() As Boolean
    <XmlElement("nvVehicleDriverName")> Public Property nvVehicleDriverName() As String
    <XmlElement("nvVehicleDriverAddr1")> Public Property nvVehicleDriverAddr1() As String
    <XmlElement("nvVehicleDriverAddr2")> Public Property nvVehicleDriverAddr2() As String
    <XmlElement("nvVehicleDriverAddr3")> Public Property nvVehicleDriverAddr3() As String
    <XmlElement("nvVehicleDriverAddr4")> Public Property nvVehicleDriverAddr4() As String
    <XmlElement("nvVehicleDriverAddr5")> Public Property nvVehicleDriverAddr5() As String
    <XmlElement("nvVehicleDriverPostCode")> Public Property nvVehicleDriverPostCode() As String
    <XmlElement("nvVehicleDriverCountry")> Public Property nvVehicleDriverCountry() As String
    <XmlElement("ntxtNotes")> Public Property ntxtNotes() As String
    <XmlElement("nvCaseNumber")> Public Property nvCaseNumber() As String
    <XmlElement("dtCaseHearingDate")> Public Property dtCaseHearingDate() As Nullable(Of Date)
    <XmlElement("dtEvidenceSubmitBy")> Public Property dtEvidenceSubmitBy() As Nullable(Of Date)
    <XmlElement("intHearingTypeID")> Public Property intHearingTypeID() As Nullable(Of Integer)
    <XmlElement("nvType")> Public Property nvType() As String
    <XmlElement("strUpdateTab")> Public Property strUpdateTab() As String

End Class
''' <summary>
''' Returned by all four edit operations. ErrorCode holds either the business object's code or the
''' text of the Err number from a caught exception.
''' </summary>
<XmlRoot("editTicketResponseInfo")> Public Class editTicketResponseInfo
    ''' <summary>
    ''' Kept as a String so it can hold both the business object's code and the converted Err
    ''' number.
    ''' </summary>
    <XmlElement("ErrorCode")> Public Property ErrorCode() As String
    <XmlElement("ErrorMessage")> Public Property ErrorMessage() As String
End Class
