' Publishes three SOAP methods that pay, undo a payment for, and query the status of a ticket,
' each delegating to a BO_Ticket created and disposed per call. The pay and unpay methods build a
' text log as they go. That log travels beside the response in a small structure that BO_Ticket
' hands back. At the end it is written through WriteLogString, which appends to a shared file
' under a named mutex when logging is switched on. When a pay call fails with a SqlException, save
' may write the request as an XML file to a reprocessing folder for a later retry. Request and
' response classes fix the XML element names callers see.
Option Explicit On
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Xml
Imports torriZa.BO
Imports System.Threading
Imports System.IO
Imports System.Text

<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<WebService(Namespace:="http://ticketing-services.example/")> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class CPMStoADPWebService
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Both settings are read from application state when the instance is constructed; a missing
    ''' logging flag converts to False through CBool, so nothing is logged.
    ''' </summary>
    Private ExternalWSlogFileName As String = CStr(Application("ExternalWSlogFileName"))
    Private ExternalWSloggingOn As Boolean = CBool(Application("ExternalWSloggingOn"))
    ''' <summary>
    ''' Because the mutex is named, other processes that open "loggingMutex" in the same namespace
    ''' wait on the same lock; being Shared, one handle serves all instances in this process.
    ''' </summary>
    Private Shared mut As New Mutex(False, "loggingMutex")
    <WebMethod> _
    Public Function PayCPMSTicket(ByVal objRequest As PayCPMSTicketRequest) As PayCPMSTicketResponse
        Dim resp As PayCPMSTicketResponse
        Dim payResp As New PayCPMSTicketResponseStruct()
        ' The log starts with a timestamp and every request field before the business call, so a
        ' failed call is still logged with its input.
        payResp.LogStr = DateTime.Now & " : PayCPMSTicket web method invoked" & vbCrLf
        payResp.LogStr &= "TicketNumber:" & objRequest.TicketNumber & "; PaidAmount:" & objRequest.PaidAmount & _
            "; PaymentDate:" & objRequest.PaymentDate & "; ReceiptNumber:" & objRequest.ReceiptNumber & _
            "; PaymentIdentifier:" & objRequest.PaymentIdentifier & "; KioskID:" & objRequest.KioskID & "; KioskPayDateTime:" & objRequest.KioskPayDateTime & vbCrLf
        Using boTicket As New BO_Ticket()
            With boTicket
                Try
                    ' payTicketADP receives the log structure and returns it with the response and
                    ' any extra log text. The returned copy is assigned back so those additions
                    ' are kept.
                    payResp = .payTicketADP(objRequest, payResp)
                    resp = payResp.ObjRes
                Catch ex As SqlClient.SqlException
                    Dim sqlstr As String = String.Empty
                    ' Only "webuser" payments are saved to disk when SQL Server fails. They get
                    ' 180/INFO so the caller can treat the payment as queued. All other
                    ' identifiers, and webuser payments that could not be saved, get 190/ERROR.
                    If objRequest.PaymentIdentifier = "webuser" Then
                        sqlstr = save(objRequest)
                    End If
                    If Not String.IsNullOrEmpty(sqlstr) Then
                        resp = New PayCPMSTicketResponse
                        resp.ResponseCode = 180
                        resp.ResponseLevel = "INFO"
                        ' Only the file name goes back to the caller, not the folder. This
                        ' branch runs only when save returned a path.
                        resp.ResponseMessage = "DB_BUSY - Payment details are saved for retry to: " & System.IO.Path.GetFileName(sqlstr)
                        ' ex.ToString includes the stack trace, so a failure entry can span many
                        ' lines of the log.
                        payResp.LogStr &= "SQL Server Exception. Exception: " & ex.ToString & vbCrLf
                        payResp.LogStr &= "The request was saved to retry later." & vbCrLf
                    Else
                        resp = New PayCPMSTicketResponse
                        resp.ResponseCode = 190
                        resp.ResponseLevel = "ERROR"
                        resp.ResponseMessage = "Failed to pay CPMS ticket"
                        payResp.LogStr &= "Failure, An exception has been thrown. Exception: " & ex.ToString & vbCrLf
                    End If
                Catch ex As Exception
                    resp = New PayCPMSTicketResponse
                    resp.ResponseCode = 190
                    resp.ResponseLevel = "ERROR"
                    resp.ResponseMessage = "Failed to pay CPMS ticket"
                    payResp.LogStr &= "Failure, An exception has been thrown. Exception: " & ex.ToString & vbCrLf
                End Try
            End With
        End Using
        ' The final outcome is appended and the whole entry is written once, so each call produces
        ' one block in the log file.
        payResp.LogStr &= "ResponseCode:" & resp.ResponseCode & _
            " ResponseLevel:" & resp.ResponseLevel & " ResponseMessage:" & resp.ResponseMessage & vbCrLf
        WriteLogString(payResp.LogStr)
        Return resp
    End Function

    <WebMethod> _
    Public Function UnPayCPMSTicket(ByVal objRequest As UnPayCPMSTicketRequest) As UnPayCPMSTicketResponse
        ' Same shape as PayCPMSTicket but with no retry path: every exception, SQL or otherwise,
        ' yields code 190 and the undo-pay failure message.
        Dim resp As New UnPayCPMSTicketResponse()
        Dim unpayResp As New UnPayCPMSTicketResponseStruct()
        unpayResp.LogStr = DateTime.Now & " : UnPayCPMSTicket web method invoked" & vbCrLf
        unpayResp.LogStr &= "TicketNumber:" & objRequest.TicketNumber & "; PaidAmount:" & objRequest.PaidAmount & _
            "; PaymentDate:" & objRequest.PaymentDate & "; ReceiptNumber:" & objRequest.ReceiptNumber & _
            "; PaymentIdentifier:" & objRequest.PaymentIdentifier & vbCrLf
        Using boTicket As New BO_Ticket()
            With boTicket
                Try
                    unpayResp = .UNpayTicketADP(objRequest, unpayResp)
                    resp = unpayResp.ObjRes
                Catch ex As Exception
                    resp = New UnPayCPMSTicketResponse()
                    resp.ResponseCode = 190
                    resp.ResponseLevel = "ERROR"
                    resp.ResponseMessage = "Failed to undo-pay CPMS ticket"
                    unpayResp.LogStr &= "Failure, An exception has been thrown. Exception: " & ex.ToString & vbCrLf
                End Try
            End With
        End Using
        unpayResp.LogStr &= "ResponseCode:" & resp.ResponseCode & _
            " ResponseLevel:" & resp.ResponseLevel & " ResponseMessage:" & resp.ResponseMessage & vbCrLf
        WriteLogString(unpayResp.LogStr)
        Return resp
    End Function
    <WebMethod> _
    Public Function GetPVTStatus(ByVal objRequest As GetPVTStatusRequest) As GetPVTStatusResponse
        ' Unlike the pay methods, this status query writes no log; any exception from
        ' GetPVTStatusADP becomes code 120 with level ERROR.
        Dim resp As New GetPVTStatusResponse
        Using boTicket As New BO_Ticket
            With boTicket
                Try
                    resp = .GetPVTStatusADP(objRequest)

                Catch ex As Exception
                    resp = New GetPVTStatusResponse
                    resp.ResponseCode = 120
                    resp.ResponseLevel = "ERROR"
                    resp.ResponseMessage = "Failed to get PVT Status"
                End Try
            End With
        End Using
        Return resp
    End Function
    Private Sub WriteLogString(ByVal logString As String)
        ' When logging is off nothing is written and the mutex is not touched.
        If ExternalWSloggingOn Then
            mut.WaitOne()
            Try
                ' Each entry ends with a dashed separator line so consecutive blocks can be told
                ' apart in the file.
                logString &= "---------------------------------------------------------------" & vbCrLf
                ' FileMode.Append creates the file if missing and writes at its end; holding the
                ' mutex around the open keeps entries from different calls from interleaving.
                Using fs As FileStream = New FileStream(ExternalWSlogFileName, FileMode.Append, FileAccess.Write, FileShare.Write)
                    AddText(fs, logString)
                    fs.Flush()
                    fs.Close()
                End Using
            Catch ioEx As Exception
            End Try
            ' The release sits after the Try, and the empty Catch stops any write error from
            ' escaping, so the mutex is released even when the file cannot be opened.
            mut.ReleaseMutex()
        End If
    End Sub
    Private Sub AddText(ByVal fs As FileStream, ByVal value As String)
        ' UTF8Encoding(True) enables the byte order mark, but GetBytes does not emit it, so
        ' appended entries contain no BOM.
        Dim info As Byte() = New UTF8Encoding(True).GetBytes(value)
        fs.Write(info, 0, info.Length)
    End Sub
    Private Function save(ByVal request As PayCPMSTicketRequest) As String
        Dim fullpath As String = String.Empty
        Try
            ' The folder is cached in application state. Only when it is absent is it read from
            ' the PaymentReprocessingFolder app setting, and the directory is created in that
            ' branch alone. If the directory goes missing later, the write fails and save returns
            ' an empty string.
            Dim folder As String = Application("PaymentReprocessingFolder")
            If IsNothing(folder) Then
                Dim reader As New System.Configuration.AppSettingsReader()
                Application("PaymentReprocessingFolder") = reader.GetValue("PaymentReprocessingFolder", GetType(System.String))
                folder = Application("PaymentReprocessingFolder")
                If Not IO.Directory.Exists(folder) Then
                    IO.Directory.CreateDirectory(folder)
                End If
            End If
            ' Path.GetRandomFileName gives an eight-plus-three character name, so ticket AB123
            ' yields something like AB123k2x9qv1p.ab3.xml, letting repeated saves for the same
            ' ticket sit side by side.
            Dim filename As String = request.TicketNumber & Path.GetRandomFileName & ".xml"
            Dim candidate As String = IO.Path.Combine(folder, filename)
            ' An empty folder setting falls back to the current directory. The base gets a
            ' trailing separator so that a folder C:\Retry does not also accept paths under
            ' C:\Retry2.
            Dim baseDir As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(folder), ".", folder))
            If Not baseDir.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
                baseDir &= IO.Path.DirectorySeparatorChar
            End If
            ' The combined path is fully resolved before the prefix test. A ticket number such as
            ' ..\x turns C:\Retry\..\xabc.xml into C:\xabc.xml, which fails the test; the
            ' ArgumentException is caught below and save returns an empty string.
            If Not IO.Path.GetFullPath(candidate).StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
                Throw New ArgumentException("Ticket number cannot be used as a file name.")
            End If
            fullpath = candidate
            ' The request is wrapped in PayTicketRequest and serialized by that wrapper's runtime
            ' type, so the file's XML layout is defined by PayTicketRequest, not by
            ' PayCPMSTicketRequest.
            Dim factory As New PayTicketRequest(request)

            Using writer As New StreamWriter(fullpath)
                Dim serializer As XmlSerializer = New XmlSerializer(factory.GetType())
                serializer.Serialize(writer, factory)
                writer.Close()
            End Using
        Catch ex As Exception
            ' Any failure, including a rejected name or a write error, is reported only as an
            ' empty string, which PayCPMSTicket treats as not saved and answers with code 190.
            fullpath = String.Empty
        End Try
        Return fullpath
    End Function
End Class
''' <summary>
''' Lets a BO_Ticket method return both the response and the accumulated log text in one value; as a
''' structure it is copied on assignment.
''' </summary>
Public Structure PayCPMSTicketResponseStruct
    Private objResponse As PayCPMSTicketResponse
    Private logString As String
    Public Property LogStr() As String
        Get
            Return logString
        End Get
        Set(ByVal Value As String)
            logString = Value
        End Set
    End Property
    Public Property ObjRes() As PayCPMSTicketResponse
        Get
            Return objResponse
        End Get
        Set(ByVal Value As PayCPMSTicketResponse)
            objResponse = Value
        End Set
    End Property
End Structure
''' <summary>
''' Plays the same role for the undo-pay call.
''' </summary>
Public Structure UnPayCPMSTicketResponseStruct
    Private objResponse As UnPayCPMSTicketResponse
    Private logString As String
    Public Property LogStr() As String
        Get
            Return logString
        End Get
        Set(ByVal Value As String)
            logString = Value
        End Set
    End Property
    Public Property ObjRes() As UnPayCPMSTicketResponse
        Get
            Return objResponse
        End Get
        Set(ByVal Value As UnPayCPMSTicketResponse)
            objResponse = Value
        End Set
    End Property
End Structure

''' <summary>
''' The XML root is PayCPMSTicketName, not the class name, and the element names are camel-case. The
''' kiosk fields exist only on the pay request, and KioskPayDateTime is carried as text, not as a
''' date.
''' </summary>
<XmlRoot("PayCPMSTicketName")> _
Public Class PayCPMSTicketRequest
    Private _ticketNumber As String
    Private _paidAmount As Double
    Private _paymentDateTime As DateTime
    Private _receiptNumber As String
    Private _paymentIdentifier As String
    Private _kioskID As String
    Private _kioskPayDateTime As String

    <XmlElement("ticketNumber")> _
    Public Property TicketNumber() As String
        Get
            Return _ticketNumber
        End Get
        Set(ByVal value As String)
            _ticketNumber = value
        End Set
    End Property
    <XmlElement("paidAmount")> _
    Public Property PaidAmount() As Double
        Get
            Return _paidAmount
        End Get
        Set(ByVal value As Double)
            _paidAmount = value
        End Set
    End Property
    <XmlElement("paymentDateTime")> _
    Public Property PaymentDate() As DateTime
        Get
            Return _paymentDateTime
        End Get
        Set(ByVal value As DateTime)
            _paymentDateTime = value
        End Set
    End Property
    <XmlElement("receiptNumber")> _
    Public Property ReceiptNumber() As String
        Get
            Return _receiptNumber
        End Get
        Set(ByVal value As String)
            _receiptNumber = value
        End Set
    End Property

    <XmlElement("paymentIdentifier")> _
    Public Property PaymentIdentifier() As String
        Get
            Return _paymentIdentifier
        End Get
        Set(ByVal value As String)
            _paymentIdentifier = value
        End Set
    End Property
    <XmlElement("kioskID")> _
    Public Property KioskID() As String
        Get
            Return _kioskID
        End Get
        Set(ByVal value As String)
            _kioskID = value
        End Set
    End Property
    <XmlElement("kioskPayDateTime")> _
    Public Property KioskPayDateTime() As String
        Get
            Return _kioskPayDateTime
        End Get
        Set(ByVal value As String)
            _kioskPayDateTime = value
        End Set
    End Property

    Public Sub New()

    End Sub
End Class

''' <summary>
''' Callers see snake_case elements such as response_code and issued_date; the unpay response uses
''' the same element names under its own root.
''' </summary>
<XmlRoot("PayCPMSTicketNameResponse")> _
Public Class PayCPMSTicketResponse
    Private _intResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String
    Private _strIssuedDate As Date
    <XmlElement("response_code")> _
    Public Property ResponseCode() As Integer
        Get
            Return _intResponseCode
        End Get
        Set(ByVal value As Integer)
            _intResponseCode = value
        End Set
    End Property
    <XmlElement("response_level")> _
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal value As String)
            _strResponseLevel = value
        End Set
    End Property
    <XmlElement("response_message")> _
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal value As String)
            _strResponseMessage = value
        End Set
    End Property
    <XmlElement("issued_date")> _
    Public Property IssuedDate() As Date
        Get
            Return _strIssuedDate
        End Get
        Set(ByVal value As Date)
            _strIssuedDate = value
        End Set
    End Property
    Public Sub New()

    End Sub
End Class

''' <summary>
''' Unlike the pay request, the payment identifier element here is PaymentIdentifier with a capital
''' P, so clients must use different casing for the two operations.
''' </summary>
<XmlRoot("UnPayCPMSTicketName")> _
Public Class UnPayCPMSTicketRequest
    Private _ticketNumber As String
    Private _paidAmount As Double
    Private _paymentDateTime As DateTime
    Private _receiptNumber As String
    Private _paymentIdentifier As String

    <XmlElement("ticketNumber")> _
    Public Property TicketNumber() As String
        Get
            Return _ticketNumber
        End Get
        Set(ByVal value As String)
            _ticketNumber = value
        End Set
    End Property
    <XmlElement("paidAmount")> _
    Public Property PaidAmount() As Double
        Get
            Return _paidAmount
        End Get
        Set(ByVal value As Double)
            _paidAmount = value
        End Set
    End Property
    <XmlElement("paymentDateTime")> _
    Public Property PaymentDate() As DateTime
        Get
            Return _paymentDateTime
        End Get
        Set(ByVal value As DateTime)
            _paymentDateTime = value
        End Set
    End Property
    <XmlElement("receiptNumber")> _
    Public Property ReceiptNumber() As String
        Get
            Return _receiptNumber
        End Get
        Set(ByVal value As String)
            _receiptNumber = value
        End Set
    End Property
    <XmlElement("PaymentIdentifier")> _
    Public Property PaymentIdentifier() As String
        Get
            Return _paymentIdentifier
        End Get
        Set(ByVal value As String)
            _paymentIdentifier = value
        End Set
    End Property
    Public Sub New()

    End Sub
End Class

<XmlRoot("UnPayCPMSTicketNameResponse")> _
Public Class UnPayCPMSTicketResponse
    Private _intResponseCode As String
    Private _strResponseLevel As String
    Private _strResponseMessage As String
    Private _strIssuedDate As Date
    <XmlElement("response_code")> _
    Public Property ResponseCode() As Integer
        Get
            Return _intResponseCode
        End Get
        Set(ByVal value As Integer)
            _intResponseCode = value
        End Set
    End Property
    <XmlElement("response_level")> _
    Public Property ResponseLevel() As String
        Get
            Return _strResponseLevel
        End Get
        Set(ByVal value As String)
            _strResponseLevel = value
        End Set
    End Property
    <XmlElement("response_message")> _
    Public Property ResponseMessage() As String
        Get
            Return _strResponseMessage
        End Get
        Set(ByVal value As String)
            _strResponseMessage = value
        End Set
    End Property
    <XmlElement("issued_date")> _
    Public Property IssuedDate() As Date
        Get
            Return _strIssuedDate
        End Get
        Set(ByVal value As Date)
            _strIssuedDate = value
        End Set
    End Property
    Public Sub New()

    End Sub
End Class
