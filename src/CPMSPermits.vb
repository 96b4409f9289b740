' Exposes three SOAP web methods that look up a permit, renew it, or look it up by registration,
' and each one hands the work to BO_Permit inside a Using block. Any exception becomes a fixed
' error response instead of a SOAP fault. Only RenewPermit logs: it builds a text record of the
' request and passes it, together with the response, through RenewPermitResponseStruct to the
' business call. It then appends the outcome and hands the record to WriteLogString, which appends
' it to a file under a named mutex when the logging flag in application state is on. The remaining
' classes are XML-serialized request and response shapes, and their element names, not their
' property names, form the wire contract.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports torriZa.BO
Imports System.Threading
Imports System.IO

<WebService(Namespace:="http://webservices.example/")>
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class CPMSPermits
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' A named mutex is shared by every process on the machine that opens the same name, so this
    ''' serializes appends from other worker processes as well as from threads here. It is created
    ''' unowned (False), so creating it never blocks.
    ''' </summary>
    Private Shared mut As New Mutex(False, "loggingMutex")

    ''' <summary>
    ''' Copies the log settings from application state for each instance. A missing
    ''' ExternalWSloggingOn entry converts to False, so logging stays off unless the flag is set.
    ''' </summary>
    Public Sub New()
        ExternalWSlogFileName = Application("ExternalWSlogFileName")
        ExternalWSloggingOn = Application("ExternalWSloggingOn")
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Web Method for the Get Permit web service.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <WebMethod()>
    Public Function GetPermit(ByVal objRequest As GetPermitRequest) As GetPermitResponse

        ' Created before the call so the Catch has an object to fill. On failure the caller gets
        ' this fresh object with only the three status fields set, and the DateTime, Decimal and
        ' Boolean fields are still serialized with their defaults (DateTime.MinValue, 0, False).
        Dim objResponse As New GetPermitResponse

        Using objBoPermit As New torriZa.BO.BO_Permit
            With objBoPermit
                Try
                    ' On success, the response returned by the business object replaces the
                    ' pre-built one entirely.
                    objResponse = .GetPermit(objRequest)
                Catch ex As Exception
                    ' ResponseCode is a String, so 500 is stored as "500". Each web method uses
                    ' its own code (500 here, 600 for renewal, 700 for lookup by registration), so
                    ' a caller can tell which operation failed. The exception itself is neither
                    ' returned nor logged here.
                    objResponse.ResponseCode = 500
                    objResponse.ResponseLevel = "ERROR"
                    objResponse.ResponseMessage = "Failed to retrieve permit"
                End Try
            End With
        End Using

        Return objResponse

    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Web Method for the Permit Renewal web service.
    ''' </summary>
    ''' <remarks>
    ''' Update a permit according to the input
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <WebMethod()>
    Public Function RenewPermit(ByVal objRequest As RenewPermitRequest) As RenewPermitResponse

        'This module is to add the logging functionality
        Dim objRenewPermitStruct As New RenewPermitResponseStruct
        Dim objResponse As New RenewPermitResponse

        ' Read again on every call, so the log write at the end uses the settings as they stand
        ' now.
        ExternalWSlogFileName = Application("ExternalWSlogFileName")
        ExternalWSloggingOn = Application("ExternalWSloggingOn")

        ' The record starts with the timestamp and every request field. Date.Now, paymentDate and
        ' amount are turned into text using the server's current culture, so the log format
        ' follows regional settings. The trailing line break makes later appends start on a new
        ' line.
        objRenewPermitStruct.LogStr = Date.Now & " : RenewPermit web method invoked" & vbCrLf _
        & "PermitNumber:" & objRequest.permitNumber & "; " _
        & "PaymentDate:" & objRequest.paymentDate & "; " _
        & "TransactionID:" & objRequest.transactionID & "; " _
        & "Amount:" & objRequest.amount & "; " _
        & "PaymentIdentifier:" & objRequest.paymentIdentifier & "; " _
        & "KioskID:" & objRequest.KioskID & "; " _
        & "KioskPayDateTime:" & objRequest.KioskPayDateTime & vbCrLf

        Using objBoPermit As New torriZa.BO.BO_Permit
            With objBoPermit
                Try
                    ' The struct carries the log text into the business call and comes back with
                    ' the response and the log text that call returns. The returned struct
                    ' replaces the local one, so the record written below is the returned text.
                    objRenewPermitStruct = .RenewPermitCPM(objRequest, objRenewPermitStruct)
                    objResponse = objRenewPermitStruct.ObjRes
                Catch ex As Exception
                    objResponse.ResponseCode = 600
                    objResponse.ResponseLevel = "ERROR"
                    objResponse.ResponseMessage = "Failed renewing permit"
                    ' Unlike the caller, who sees only the fixed 600 message, the log receives the
                    ' full exception text including the stack trace.
                    objRenewPermitStruct.LogStr += "Failure, An exception has been thrown. Exception: " & ex.ToString() & vbCrLf
                End Try
            End With
        End Using

        ' Appended on both the success and failure paths, so every record ends with the status
        ' actually returned. For example, a failure ends with "ResponseCode:600
        ' ResponseLevel:ERROR ResponseMessage:Failed renewing permit".
        objRenewPermitStruct.LogStr += "ResponseCode:" & objResponse.ResponseCode & " ResponseLevel:" & objResponse.ResponseLevel & " ResponseMessage:" & objResponse.ResponseMessage & vbCrLf
        ' Written after the business call has finished, and WriteLogString swallows its own
        ' errors, so a failed log write can't change the response.
        WriteLogString(objRenewPermitStruct.LogStr)

        Return objResponse

    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Web Method for the Get Permit by Guardian Reg web service.
    ''' </summary>
    ''' <remarks>
    ''' Obtains the details of a permit according to the input permit reg come from Guardian
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <WebMethod()>
    Public Function GetPermitByReg(ByVal objRequest As GetPermitByRegRequest) As GetPermitByRegResponse

        Dim objResponse As New GetPermitByRegResponse
        Dim objBoPermit As New torriZa.BO.BO_Permit
        Using objBoPermit
            With objBoPermit
                Try
                    objResponse = .GetPermitByReg(objRequest)
                Catch ex As Exception
                    objResponse.ResponseCode = 700
                    objResponse.ResponseLevel = "ERROR"
                    objResponse.ResponseMessage = "Failed to retrieve permit"
                End Try
            End With
        End Using

        Return objResponse

    End Function


    ''' <summary>
    ''' Per-instance copies of the application-state settings, set in the constructor and again in
    ''' RenewPermit.
    ''' </summary>
    Private ExternalWSlogFileName As String
    Private ExternalWSloggingOn As Boolean

    ''' <summary>
    ''' Appends one record plus a dashed separator line. The mutex is held across opening, writing
    ''' and closing the file, so records from concurrent calls don't interleave. Every exception
    ''' inside is swallowed, which keeps logging failures out of the web response.
    ''' </summary>
    Private Sub WriteLogString(ByVal logString As String)

        If ExternalWSloggingOn Then
            mut.WaitOne()
            Try
                logString += "---------------------------------------------------------------" & vbCrLf
                ' FileMode.Append creates the file if it is missing and positions the stream at
                ' the end. FileShare.Write lets other writers open the file while this handle is
                ' open.
                Using createLogFile As New FileStream(ExternalWSlogFileName, _
                                                    FileMode.Append, _
                                                    FileAccess.Write, _
                                                    FileShare.Write)
                AddText(createLogFile, logString)
                createLogFile.Flush()
                createLogFile.Close()
                End Using
            Catch ex As Exception
            End Try
            ' Released outside the Try. Because the Catch swallows everything, this line still
            ' runs after a failed write, so the mutex is not left held.
            mut.ReleaseMutex()
        End If
    End Sub

    ''' <summary>
    ''' Encodes the text as UTF-8 and writes it at the stream's current position. GetBytes never
    ''' emits the byte-order mark, even though the encoder is constructed with True, so repeated
    ''' appends don't insert marks mid-file.
    ''' </summary>
    Private Sub AddText(ByVal fs As FileStream, ByVal value As String)
        Dim info As Byte() = New System.Text.UTF8Encoding(True).GetBytes(value)
        fs.Write(info, 0, info.Length)
    End Sub

End Class

''' <summary>
''' Pairs the renewal response with the accumulated log text, so one return value from the business
''' call can carry both. As a structure it is copied on assignment, so changes made to a copy appear
''' here only when the copy is assigned back, as RenewPermit does.
''' </summary>
Public Structure RenewPermitResponseStruct

    Private objResponse As RenewPermitResponse
    Private logString As String


    Public Property LogStr() As String
        Get
            Return logString
        End Get
        Set(ByVal value As String)
            logString = value
        End Set
    End Property

    Public Property ObjRes() As RenewPermitResponse
        Get
            Return objResponse
        End Get
        Set(ByVal value As RenewPermitResponse)
            objResponse = value
        End Set
    End Property

End Structure

''' <summary>
''' The XmlElement names are what callers send, so renaming a property leaves the contract unchanged
''' but changing an element name breaks it.
''' </summary>
<XmlRoot("GetPermitRequest")> _
Public Class GetPermitRequest

    Private _permitNumber As String
    <XmlElement("permitNumber")> _
    Public Property PermitNumber() As String
        Get
            Return _permitNumber
        End Get
        Set(ByVal value As String)
            _permitNumber = value
        End Set
    End Property

    Private _localeID As String
    <XmlElement("localeID")> _
    Public Property LocaleID() As String
        Get
            Return _localeID
        End Get
        Set(ByVal value As String)
            _localeID = value
        End Set
    End Property

End Class

''' <summary>
''' Some element names differ from their property names: permitNumber is written as "PermitNumber"
''' and issuedDate as "issueDate", while the request uses lowercase "permitNumber".
''' </summary>
<XmlRoot("GetPermitResponse")> _
Public Class GetPermitResponse

    ' Status for the response
    Private _strResponseCode As String
    ''' <summary>
    ''' Kept as a string even though the service assigns numeric codes such as 500.
    ''' </summary>
    <XmlElement("response_code")> _
    Public Property ResponseCode() As String
        Get
            Return _strResponseCode
        End Get
        Set(ByVal value As String)
            _strResponseCode = value
        End Set
    End Property

    ' Status level for the response
    Private _strResponseLevel As String
    <XmlElement("response_level")> _
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal value As String)
            _strResponseLevel = value
        End Set
    End Property

    ' Status description for the response
    Private _strResponseMessage As String
    <XmlElement("response_message")> _
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal value As String)
            _strResponseMessage = value
        End Set
    End Property

    Private _permitNumber As String
    <XmlElement("PermitNumber")> _
    Public Property permitNumber() As String
        Get
            Return _permitNumber
        End Get
        Set(ByVal value As String)
            _permitNumber = value
        End Set
    End Property

    Private _type As String
    <XmlElement("type")> _
    Public Property type() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
        End Set
    End Property

    Private _issuedDate As DateTime
    <XmlElement("issueDate")> _
    Public Property issuedDate() As DateTime
        Get
            Return _issuedDate
        End Get
        Set(ByVal value As DateTime)
            _issuedDate = value
        End Set
    End Property

    Private _stage As String
    <XmlElement("stage")> _
    Public Property stage() As String
        Get
            Return _stage
        End Get
        Set(ByVal value As String)
            _stage = value
        End Set
    End Property

    Private _validUntil As DateTime
    <XmlElement("validUntil")> _
    Public Property validUntil() As DateTime
        Get
            Return _validUntil
        End Get
        Set(ByVal value As DateTime)
            _validUntil = value
        End Set
    End Property

    Private _zone As String
    <XmlElement("zone")> _
    Public Property zone() As String
        Get
            Return _zone
        End Get
        Set(ByVal value As String)
            _zone = value
        End Set
    End Property

    Private _renewalFees As Decimal
    <XmlElement("renewalFees")> _
    Public Property renewalFees() As Decimal
        Get
            Return _renewalFees
        End Get
        Set(ByVal value As Decimal)
            _renewalFees = value
        End Set
    End Property

    Private _renewable As Boolean
    <XmlElement("renewable")> _
    Public Property renewable() As Boolean
        Get
            Return _renewable
        End Get
        Set(ByVal value As Boolean)
            _renewable = value
        End Set
    End Property

    Private _processPayment As Boolean
    <XmlElement("processPayment")> _
    Public Property processPayment() As Boolean
        Get
            Return _processPayment
        End Get
        Set(ByVal value As Boolean)
            _processPayment = value
        End Set
    End Property
End Class

''' <summary>
''' paymentDate and amount are typed, so a malformed value is rejected by the XML serializer before
''' RenewPermit runs. KioskPayDateTime is free text and is logged exactly as received.
''' </summary>
<XmlRoot("RenewPermitRequest")> _
Public Class RenewPermitRequest

    Private _permitNumber As String
    <XmlElement("permitNumber")> _
    Public Property permitNumber() As String
        Get
            Return _permitNumber
        End Get
        Set(ByVal value As String)
            _permitNumber = value
        End Set
    End Property

    Private _paymentDate As DateTime
    <XmlElement("paymentDate")> _
    Public Property paymentDate() As DateTime
        Get
            Return _paymentDate
        End Get
        Set(ByVal value As DateTime)
            _paymentDate = value
        End Set
    End Property

    Private _transactionID As String
    <XmlElement("transactionID")> _
    Public Property transactionID() As String
        Get
            Return _transactionID
        End Get
        Set(ByVal value As String)
            _transactionID = value
        End Set
    End Property

    Private _amount As Decimal
    <XmlElement("amount")> _
    Public Property amount() As Decimal
        Get
            Return _amount
        End Get
        Set(ByVal value As Decimal)
            _amount = value
        End Set
    End Property

    Private _paymentIdentifier As String
    <XmlElement("paymentIdentifier")> _
    Public Property paymentIdentifier() As String
        Get
            Return _paymentIdentifier
        End Get
        Set(ByVal value As String)
            _paymentIdentifier = value
        End Set
    End Property

    Private _kioskID As String
    <XmlElement("kioskID")> _
    Public Property KioskID() As String
        Get
            Return _kioskID
        End Get
        Set(ByVal value As String)
            _kioskID = value
        End Set
    End Property

    Private _kioskPayDateTime As String
    <XmlElement("kioskPayDateTime")> _
    Public Property KioskPayDateTime() As String
        Get
            Return _kioskPayDateTime
        End Get
        Set(ByVal value As String)
            _kioskPayDateTime = value
        End Set
    End Property
End Class

''' <summary>
''' Carries only status fields, and RenewPermit fills the same three for success and for its 600
''' error.
''' </summary>
<XmlRoot("RenewPermitResponse")> _
Public Class RenewPermitResponse

    ' Status for the response
    Private _strResponseCode As String
    <XmlElement("response_code")> _
    Public Property ResponseCode() As String
        Get
            Return _strResponseCode
        End Get
        Set(ByVal value As String)
            _strResponseCode = value
        End Set
    End Property

    ' Status level for the response
    Private _strResponseLevel As String
    <XmlElement("response_level")> _
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal value As String)
            _strResponseLevel = value
        End Set
    End Property

    ' Status description for the response
    Private _strResponseMessage As String
    <XmlElement("response_message")> _
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal value As String)
            _strResponseMessage = value
        End Set
    End Property

End Class

#If False Then ' RevokePermitRequest/Response stand in RevokePermitRequest.vb and PermitResponse.vb
<XmlRoot("RevokePermitRequest")> _
Public Class RevokePermitRequest

    Private _permitNumber As String
    <XmlElement("permitNumber")> _
    Public Property permitNumber() As String
        Get
            Return _permitNumber
        End Get
        Set(ByVal value As String)
            _permitNumber = value
        End Set
    End Property

    Private _cancellationDate As DateTime
    <XmlElement("cancellationDate")> _
    Public Property cancellationDate() As DateTime
        Get
            Return _cancellationDate
        End Get
        Set(ByVal value As DateTime)
            _cancellationDate = value
        End Set
    End Property

    Private _transactionID As String
    <XmlElement("transactionID")> _
    Public Property transactionID() As String
        Get
            Return _transactionID
        End Get
        Set(ByVal value As String)
            _transactionID = value
        End Set
    End Property

End Class

<XmlRoot("RevokePermitResponse")> _
Public Class RevokePermitResponse

End Class
#End If
