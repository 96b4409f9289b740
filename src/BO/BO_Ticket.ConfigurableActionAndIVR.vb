' Business-layer ticket operations that each build a SqlParameter array from request data, run one
' stored procedure through SqlHelper against strConnStr, and turn the result or error into a
' response object. The IVR lookups all call GTKT_SP_GetIVRTicketDetails and pick its query with an
' @nvOperation string, passing DBNull for parameters that query does not use. ConfigurableAction
' and AddFixedAdjustChargeTicket read request fields that must be filled before the call, and they
' report through ErrorCode/ErrorMessage fields: "000" for success, "001" when the procedure raises
' that exact message, the SQL error number otherwise, or "111" for non-SQL failures. The ADP pay
' and unpay methods append progress to a log string and fill an error response before rethrowing,
' while ticket validation and PVT status turn any error into an invalid or internal-error
' response.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports torriZa.DAL

Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Configuration
Imports torriZa.BO.BO_Common

Namespace BO
    Partial Public Class BO_Ticket
        Implements IDisposable

        ''' <summary>
        ''' Runs the stored procedure named in _configurableRequestInfo with twelve fixed parameters
        ''' plus any caller-supplied extras. The outcome goes into _configurableResponseInfo, so
        ''' that field must exist before the call and is read afterwards.
        ''' </summary>
        Public Sub ConfigurableAction()
            Dim sqlParameters As List(Of SqlParameter)
            sqlParameters = _configurableRequestInfo.sqlParameters
            ' A missing extra-parameter list counts as zero extras, so the sizing and copy below
            ' still work.
            Dim paramCount As Integer = If(sqlParameters Is Nothing, 0, sqlParameters.Count)
            Dim storedProcedure As String = _configurableRequestInfo.strStoredProcedureName

            ' VB array bounds are inclusive, so this gives 13 + paramCount slots. The fixed
            ' parameters fill 0–11 and the extras start at 12; with 2 extras they take 12 and 13,
            ' and slot 14 is never assigned.
            Dim parameters(12 + paramCount) As SqlParameter

            parameters(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            parameters(0).Value = _configurableRequestInfo.intAttendantID

            parameters(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
            parameters(1).Value = _configurableRequestInfo.intTicketID

            parameters(2) = New SqlParameter("@intStageID", SqlDbType.Int)
            parameters(2).Value = _configurableRequestInfo.intStageID

            parameters(3) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            parameters(3).Value = _configurableRequestInfo.dtEventDateTime

            parameters(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            parameters(4).Value = _configurableRequestInfo.strUserNote

            parameters(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' A reason of 0 means no reason was chosen and is sent as SQL NULL; any other value is
            ' passed through as the reason id.
            parameters(5).Value = IIf(_configurableRequestInfo.intActionReason = 0, Convert.DBNull, _configurableRequestInfo.intActionReason)

            parameters(6) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            parameters(6).Value = _configurableRequestInfo.nvLocaleId

            parameters(7) = New SqlParameter("@nvCaseNumber", SqlDbType.NVarChar)
            parameters(7).Value = _configurableRequestInfo.nvCaseNumber

            parameters(8) = New SqlParameter("@nvParam1Type", SqlDbType.NVarChar)
            parameters(8).Value = _configurableRequestInfo.Param1Type

            parameters(9) = New SqlParameter("@nvParam1Value", SqlDbType.NVarChar)
            parameters(9).Value = _configurableRequestInfo.Param1Value

            parameters(10) = New SqlParameter("@nvParam2Type", SqlDbType.NVarChar)
            parameters(10).Value = _configurableRequestInfo.Param2Type

            parameters(11) = New SqlParameter("@nvParam2Value", SqlDbType.NVarChar)
            parameters(11).Value = _configurableRequestInfo.Param2Value
            Dim i As Integer
            If (Not _configurableRequestInfo.sqlParameters Is Nothing) Then
                ' Copies the extras in their list order after the fixed ones. The procedure binds
                ' them by parameter name, so their position does not matter.
                For i = 0 To paramCount - 1
                    parameters(12 + i) = _configurableRequestInfo.sqlParameters(i)
                Next
            End If

            Try
                ' The scalar returned by the procedure is treated as the message text on success,
                ' so ErrorMessage carries data even when ErrorCode is "000".
                Dim result As String = CStr(SqlHelper.ExecuteScalar(strConnStr, CommandType.StoredProcedure, storedProcedure, parameters))
                _configurableResponseInfo.ErrorCode = "000"
                _configurableResponseInfo.ErrorMessage = result
            Catch ex As SqlException
                Dim myValue As String = ex.Message

                ' Only a SqlException whose whole message is exactly "001" is mapped to the
                ' "ConfigBulkWSError1" key. Any other SQL error reports its server error number
                ' and raw message.
                If myValue = "001" Then
                    _configurableResponseInfo.ErrorCode = "001"
                    _configurableResponseInfo.ErrorMessage = "ConfigBulkWSError1"
                Else
                    _configurableResponseInfo.ErrorCode = CStr(ex.Number)
                    _configurableResponseInfo.ErrorMessage = ex.Message
                End If

            Catch ex As Exception
                ' Any non-SQL failure, such as a cast of the scalar result, is reported with the
                ' fixed code "111".
                _configurableResponseInfo.ErrorCode = "111"
                _configurableResponseInfo.ErrorMessage = ex.Message
            Finally
                parameters = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Looks up a ticket by ticket number and car registration for the IVR. It returns a
        ''' ValidateTicketResponse with Valid "yes" and the ticket's details, or a blanked response
        ''' with Valid "no" when there is no match or any error occurs. It never throws.
        ''' </summary>
        Public Function validateticket() As ValidateTicketResponse

            Dim objResponse As New ValidateTicketResponse

            Dim parameters(3) As SqlParameter
            parameters(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            ' This operation name tells the shared procedure to return the plain detail row;
            ' validateticketEx uses a different name to get rows with photos as well.
            parameters(0).Value = "validateTicketDetails"
            parameters(1) = New SqlParameter("@nvTicketNumber", SqlDbType.NVarChar, 20)
            parameters(1).Value = _validateTicketRequestInfo.TicketNumber
            parameters(2) = New SqlParameter("@nvRegNumber", SqlDbType.NVarChar, 20)
            parameters(2).Value = _validateTicketRequestInfo.CarRegistration
            parameters(3) = New SqlParameter("@nvAuthCode", SqlDbType.NVarChar, 20)
            ' No auth code is involved in validation, so the parameter is sent as NULL to satisfy
            ' the shared procedure's signature.
            parameters(3).Value = Convert.DBNull

            Dim dr As SqlDataReader = Nothing
            Try
                dr = SqlHelper.ExecuteReader(strConnStr, "GTKT_SP_GetIVRTicketDetails", parameters)
                If Not dr Is Nothing And dr.HasRows Then
                    If dr.Read Then
                        ' Only the first row is used. Valid is set to "no" first and to "yes" only
                        ' after every column has been read, so a failure partway is still reported
                        ' as invalid, through the catch.
                        objResponse.TicketNumber = _validateTicketRequestInfo.TicketNumber.ToString
                        objResponse.Valid = "no"

                        objResponse.Amount = dr("mon_BalanceOutstanding").ToString
                        objResponse.Location = dr("nv_LocationName").ToString
                        ' The column is converted to text and parsed back with the current
                        ' culture. If parsing fails, the catch below turns the whole result into
                        ' an invalid response.
                        objResponse.DateAndTime = Date.Parse(dr("dt_DateAndTimeIssued").ToString)
                        objResponse.OffenceDescription = dr("nv_OffenceDescription").ToString
                        objResponse.RegNumber = dr("nv_Reg").ToString
                        objResponse.Currency = dr("nv_Currency").ToString
                        objResponse.Account = dr("nv_Account").ToString

                        objResponse.Valid = "yes"

                    Else
                        invalidateResponse(objResponse)
                    End If

                Else
                    invalidateResponse(objResponse)
                End If
            Catch ex As Exception
                ' Errors of any kind, including a missing column or a database failure, produce
                ' the same "no" answer as an unknown ticket, so the caller cannot tell them apart.
                invalidateResponse(objResponse)
            Finally
                If dr IsNot Nothing Then dr.Close()
                dr = Nothing
                parameters = Nothing
            End Try

            Return objResponse
        End Function
        ''' <summary>
        ''' Same lookup as validateticket, but it also returns coordinates and a list of image URLs.
        ''' The procedure returns one row per picture, and the ticket fields are repeated on each
        ''' row.
        ''' </summary>
        Public Function validateticketEx() As ValidateTicketResponse

            Dim objResponse As New ValidateTicketResponse

            Dim parameters(3) As SqlParameter
            parameters(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            ' Selects the photo-aware variant of the query, which adds nv_Latitude, nv_Longitude
            ' and int_PictureID columns.
            parameters(0).Value = "validateTicketDetailsWithPhotos"
            parameters(1) = New SqlParameter("@nvTicketNumber", SqlDbType.NVarChar, 20)
            parameters(1).Value = _validateTicketRequestInfo.TicketNumber
            parameters(2) = New SqlParameter("@nvRegNumber", SqlDbType.NVarChar, 20)
            parameters(2).Value = _validateTicketRequestInfo.CarRegistration
            parameters(3) = New SqlParameter("@nvAuthCode", SqlDbType.NVarChar, 20)
            parameters(3).Value = Convert.DBNull

            Dim strImageUrls As String

            Dim dr As SqlDataReader = Nothing
            Try
                dr = SqlHelper.ExecuteReader(strConnStr, "GTKT_SP_GetIVRTicketDetails", parameters)
                If Not dr Is Nothing And dr.HasRows Then
                    If dr.Read Then
                        objResponse.TicketNumber = _validateTicketRequestInfo.TicketNumber.ToString
                        objResponse.Valid = "no"

                        objResponse.Amount = dr("mon_BalanceOutstanding").ToString
                        objResponse.Location = dr("nv_LocationName").ToString
                        objResponse.DateAndTime = Date.Parse(dr("dt_DateAndTimeIssued").ToString)
                        objResponse.OffenceDescription = dr("nv_OffenceDescription").ToString
                        objResponse.RegNumber = dr("nv_Reg").ToString
                        objResponse.Currency = dr("nv_Currency").ToString
                        objResponse.Account = dr("nv_Account").ToString

                        ' Valid becomes "yes" before the coordinate and image reads, so a failure
                        ' there still reaches the catch, which resets it to "no".
                        objResponse.Valid = "yes"
                        objResponse.Latitude = dr("nv_Latitude").ToString
                        objResponse.Longitude = dr("nv_Longitude").ToString


                        objResponse.ImageList = New List(Of String)

                        ' A bottom-tested loop, because the first row has already been read above.
                        ' Each pass handles the current row and then advances; the ticket fields
                        ' keep the first row's values.
                        Do
                            ' The base URL is read from the ImagesUrl app setting on every pass,
                            ' so each URL starts from it fresh. For picture id 42 the entry is
                            ' that setting followed by "42".
                            strImageUrls = ConfigurationManager.AppSettings("ImagesUrl")


                            strImageUrls = strImageUrls & dr("int_PictureID").ToString

                            ' A ticket without photos comes as one row with no picture id: no URL.
                            If Not IsDBNull(dr("int_PictureID")) Then objResponse.ImageList.Add(strImageUrls)

                        Loop While dr.Read

                    Else
                        invalidateResponse(objResponse)
                    End If

                Else
                    invalidateResponse(objResponse)
                End If
            Catch ex As Exception
                ' Any failure, including one in the image loop, discards the partial result in
                ' favour of the blanked "no" response.
                invalidateResponse(objResponse)
            Finally
                If dr IsNot Nothing Then dr.Close()
                dr = Nothing
                parameters = Nothing
            End Try

            Return objResponse
        End Function

        ''' <summary>
        ''' Puts a response into the "not valid" state: it keeps the requested ticket number and
        ''' blanks the detail fields. Latitude, Longitude and ImageList are not assigned here, so
        ''' they keep whatever value they held.
        ''' </summary>
        Private Sub invalidateResponse(ByRef objResponse As ValidateTicketResponse)

            objResponse.TicketNumber = _validateTicketRequestInfo.TicketNumber
            objResponse.Valid = "no"
            objResponse.Amount = ""
            objResponse.RegNumber = ""
            objResponse.Location = ""
            objResponse.OffenceDescription = ""
            ' Nothing here sets the date to its default value, Date.MinValue, because Date is a
            ' value type.
            objResponse.DateAndTime = Nothing
            objResponse.Currency = ""
            objResponse.Account = ""


        End Sub

        ''' <summary>
        ''' Fetches the data needed to take an IVR payment for a ticket and returns it as a
        ''' payPCNRequestInfo. There is no Catch, so database or parse errors reach the caller.
        ''' </summary>
        Public Function getTicketDetailsForIVR(ByVal TicketNumber As String) As payPCNRequestInfo

            Dim objRequest As New payPCNRequestInfo

            Dim parameters(3) As SqlParameter
            parameters(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            parameters(0).Value = "getDetailsForPayment"
            parameters(1) = New SqlParameter("@nvTicketNumber", SqlDbType.NVarChar, 20)
            parameters(1).Value = TicketNumber
            parameters(2) = New SqlParameter("@nvRegNumber", SqlDbType.NVarChar, 20)
            ' Payment lookup is by ticket number only; registration and auth code are sent as
            ' NULL.
            parameters(2).Value = Convert.DBNull
            parameters(3) = New SqlParameter("@nvAuthCode", SqlDbType.NVarChar, 20)
            parameters(3).Value = Convert.DBNull

            Dim dr As SqlDataReader
            ' The reader is opened outside the Try, so a failure here leaves nothing to close.
            dr = SqlHelper.ExecuteReader(strConnStr, "GTKT_SP_GetIVRTicketDetails", parameters)

            Try
            ' The result of Read is not checked. If no row comes back, the first column access
            ' throws, and the Finally still closes the reader.
            dr.Read()
            With objRequest
                .intTicketID = Integer.Parse(CStr(dr("int_TicketID")))
                .intStageID = Integer.Parse(CStr(dr("int_StageID")))
                .monBalanceOutstanding = Decimal.Parse(CStr(dr("mon_BalanceOutstanding")))
                ' The payment type and attendant are taken from the web credit-card configuration
                ' columns in the row, not from the caller.
                .intPaymentTypeID = Integer.Parse(CStr(dr("int_WebCreditCardPaymentType")))
                .intAttendantID = Integer.Parse(CStr(dr("int_WebUserID")))
                ' Going through Decimal.Parse makes sure the column is numeric before it is stored
                ' as display text.
                .monAmountPaidToDateDisplay = CStr(Decimal.Parse(CStr(dr("mon_TotalPaid"))))
                .monPaymentTotalDisplay = CStr(Decimal.Parse(CStr(dr("mon_QuotedAmount"))))
                .dtEventDateTime = Date.Parse(CStr(dr("dt_QuotedDate")))
                .nvCurrencyCode = CStr(dr("nv_Currency"))
            End With
            Finally
                dr.Close()
            End Try
            getTicketDetailsForIVR = objRequest
        End Function

        ''' <summary>
        ''' Asks the shared procedure whether a payment with this ticket number and auth code has
        ''' been recorded. The scalar is converted by CBool, so a non-zero number gives True and 0
        ''' gives False. Errors are not caught.
        ''' </summary>
        Public Function checkWebPaymentReceived(ByVal TicketNumber As String, ByVal AuthCode As String) As Boolean

            Dim objRequest As New payPCNRequestInfo

            Dim parameters(3) As SqlParameter
            parameters(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            parameters(0).Value = "checkIfPaymentRecorded"
            parameters(1) = New SqlParameter("@nvTicketNumber", SqlDbType.NVarChar, 20)
            parameters(1).Value = TicketNumber
            parameters(2) = New SqlParameter("@nvRegNumber", SqlDbType.NVarChar, 20)
            parameters(2).Value = Convert.DBNull
            parameters(3) = New SqlParameter("@nvAuthCode", SqlDbType.NVarChar, 20)
            parameters(3).Value = AuthCode

            Return CBool(SqlHelper.ExecuteScalar(strConnStr, "GTKT_SP_GetIVRTicketDetails", parameters))

        End Function

        ''' <summary>
        ''' Records a release for the ticket in the response, using its Amount text as a Money
        ''' value. Exceptions from the save are caught and dropped, so this method returns normally
        ''' whether or not the row was written.
        ''' </summary>
        Public Sub saveReleaseDetails(ByVal objResponse As ValidateTicketResponse)

            Dim parameters(1) As SqlParameter
            parameters(0) = New SqlParameter("@nvTicketNumber", SqlDbType.NVarChar, 20)
            parameters(0).Value = objResponse.TicketNumber
            parameters(1) = New SqlParameter("@monAmount", SqlDbType.Money)
            ' Amount is a string here, and the provider converts it to money when the command
            ' runs; that conversion is covered by the same empty catch.
            parameters(1).Value = objResponse.Amount

            Try
                SqlHelper.ExecuteNonQuery(strConnStr, "GTKT_SP_SaveReleaseDetails", parameters)
            Catch ex As Exception
            Finally
                parameters = Nothing
            End Try

        End Sub


        ''' <summary>
        ''' Records a CPMS ticket payment through GTKT_SP_ADP_PayPCN. responseStruct is passed ByRef
        ''' and also returned, so the caller's variable holds the log text and the result either
        ''' way.
        ''' </summary>
        Public Function payTicketADP(ByVal objRequest As PayCPMSTicketRequest, ByRef responseStruct As PayCPMSTicketResponseStruct) As PayCPMSTicketResponseStruct
            ' LogStr collects one CRLF-ended trace line per step. The "finished" line is only
            ' added when the procedure's row was read without error.
            responseStruct.LogStr += "Start of call to payTicketADP function in BO_Ticket" & vbCrLf

            Dim parameters(6) As SqlParameter
            parameters(0) = New SqlParameter("@nv_TicketNumber", SqlDbType.NVarChar, 20)
            parameters(0).Value = objRequest.TicketNumber
            parameters(1) = New SqlParameter("@mon_PaymentTotal", SqlDbType.Money)
            parameters(1).Value = objRequest.PaidAmount
            parameters(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            parameters(2).Value = objRequest.PaymentDate
            parameters(3) = New SqlParameter("@nv_ReceiptNumber", SqlDbType.NVarChar, 20)
            parameters(3).Value = objRequest.ReceiptNumber
            parameters(4) = New SqlParameter("@nv_paymentIdentifier", SqlDbType.NVarChar, 20)
            parameters(4).Value = objRequest.PaymentIdentifier

            ' The identifier is trimmed and lower-cased before the comparison, so " Kiosk " counts
            ' as a kiosk payment and supplies the kiosk id and time.
            If Trim(objRequest.PaymentIdentifier).ToLower = "kiosk" Then
                parameters(5) = New SqlParameter("@nv_KioskID", SqlDbType.NVarChar, 50)
                parameters(5).Value = objRequest.KioskID
                parameters(6) = New SqlParameter("@nv_KioskPayDateTime", SqlDbType.NVarChar, 50)
                parameters(6).Value = objRequest.KioskPayDateTime
            Else
                ' Non-kiosk payments still send both kiosk parameters, with kiosk id 0 and no time
                ' value, so the procedure always receives seven parameters.
                parameters(5) = New SqlParameter("@nv_KioskID", SqlDbType.NVarChar, 50)
                parameters(5).Value = 0
                parameters(6) = New SqlParameter("@nv_KioskPayDateTime", SqlDbType.NVarChar, 50)
                parameters(6).Value = Nothing
            End If

            ' The response object is created before the call, so the catch below always has an
            ' object to fill.
            responseStruct.ObjRes = New PayCPMSTicketResponse
            responseStruct.LogStr += "SqlParameter array loaded, calling GTKT_SP_ADP_PayPCN " & vbCrLf
            Dim dr As SqlDataReader = Nothing
            Try
                dr = SqlHelper.ExecuteReader(strConnStr, "GTKT_SP_ADP_PayPCN", parameters)
                dr.Read()
                With responseStruct.ObjRes
                    ' Code, Level, Message and IssuedDate come from the procedure's first result
                    ' row. A missing row or a NULL IssuedDate throws and goes to the catch.
                    .ResponseCode = CType(dr("Code"), Integer)
                    .ResponseLevel = CType(dr("Level"), String)
                    .ResponseMessage = CType(dr("Message"), String)
                    .IssuedDate = CType(dr("IssuedDate"), Date)
                End With
                responseStruct.LogStr += "finished call to GTKT_SP_ADP_PayPCN. " & vbCrLf

            Catch ex As Exception
                ' On failure the response is set to code 190, level "ERROR", and the exception is
                ' rethrown. A caller that catches it still sees these values through the ByRef
                ' struct.
                With responseStruct.ObjRes
                    .ResponseCode = 190
                    .ResponseLevel = "ERROR"
                    .ResponseMessage = "Failed to pay CPMS ticket"
                End With
                Throw ex
            Finally
                If dr IsNot Nothing Then dr.Close()
                parameters = Nothing
            End Try

            Return responseStruct
        End Function

        ''' <summary>
        ''' Reverses a CPMS ticket payment through GTKT_SP_ADP_UnPayPCN, using the same log,
        ''' response and rethrow pattern as payTicketADP but without kiosk parameters.
        ''' </summary>
        Public Function UNpayTicketADP(ByVal objRequest As UnPayCPMSTicketRequest, ByRef responseStruct As UnPayCPMSTicketResponseStruct) As UnPayCPMSTicketResponseStruct
            responseStruct.LogStr += "Start of call to UnPayTicketADP function in BO_Ticket" & vbCrLf

            Dim parameters(4) As SqlParameter
            parameters(0) = New SqlParameter("@nv_TicketNumber", SqlDbType.NVarChar, 20)
            parameters(0).Value = objRequest.TicketNumber
            parameters(1) = New SqlParameter("@mon_PaymentTotal", SqlDbType.Money)
            parameters(1).Value = objRequest.PaidAmount
            parameters(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
            parameters(2).Value = objRequest.PaymentDate
            parameters(3) = New SqlParameter("@nv_ReceiptNumber", SqlDbType.NVarChar, 20)
            parameters(3).Value = objRequest.ReceiptNumber
            parameters(4) = New SqlParameter("@nv_PaymentIdentifier", SqlDbType.NVarChar, 20)
            parameters(4).Value = objRequest.PaymentIdentifier

            responseStruct.ObjRes = New UnPayCPMSTicketResponse
            responseStruct.LogStr += "SqlParameter array loaded, calling GTKT_SP_ADP_UnPayPCN " & vbCrLf
            Dim dr As SqlDataReader = Nothing
            Try
                dr = SqlHelper.ExecuteReader(strConnStr, "GTKT_SP_ADP_UnPayPCN", parameters)
                dr.Read()
                With responseStruct.ObjRes
                    .ResponseCode = CType(dr("Code"), Integer)
                    .ResponseLevel = CType(dr("Level"), String)
                    .ResponseMessage = CType(dr("Message"), String)
                    .IssuedDate = CType(dr("IssuedDate"), Date)
                End With
                responseStruct.LogStr += "finished call to GTKT_SP_ADP_UnPayPCN. " & vbCrLf

            Catch ex As Exception
                ' Same code 190 as a failed payment, but with level "FATAL" so callers can tell an
                ' unpay failure apart.
                With responseStruct.ObjRes
                    .ResponseCode = 190
                    .ResponseLevel = "FATAL"
                    .ResponseMessage = "Failed to undo-pay CPMS ticket request"
                End With
                Throw ex
            Finally
                If dr IsNot Nothing Then dr.Close()
                parameters = Nothing
            End Try

            Return responseStruct
        End Function

        ''' <summary>
        ''' Applies a fixed or percentage charge adjustment to the ticket described by
        ''' _AddFixedAdjustChargeTicketRequestInfo. The outcome goes into
        ''' _AddFixedAdjustChargeTicketResponseInfo with the same code scheme as ConfigurableAction.
        ''' </summary>
        Public Sub AddFixedAdjustChargeTicket()

            Dim parameters(9) As SqlParameter
            ' The ticket id is sent as BigInt, unlike the Int ticket id in ConfigurableAction.
            parameters(0) = New SqlParameter("@intTicketID", SqlDbType.BigInt)
            parameters(0).Value = _AddFixedAdjustChargeTicketRequestInfo.intTicketID
            parameters(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            parameters(1).Value = _AddFixedAdjustChargeTicketRequestInfo.intAttendantID
            parameters(2) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
            parameters(2).Value = _AddFixedAdjustChargeTicketRequestInfo.dtEventDateTime
            parameters(3) = New SqlParameter("@intStageID", SqlDbType.Int)
            parameters(3).Value = _AddFixedAdjustChargeTicketRequestInfo.intStageID
            parameters(4) = New SqlParameter("@monNewBalance", SqlDbType.Money)
            parameters(4).Value = _AddFixedAdjustChargeTicketRequestInfo.monNewBalance
            parameters(5) = New SqlParameter("@intEventDescID", SqlDbType.Int)
            parameters(5).Value = _AddFixedAdjustChargeTicketRequestInfo.intEventDesc
            parameters(6) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
            parameters(6).Value = _AddFixedAdjustChargeTicketRequestInfo.intEventType
            parameters(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 100)
            parameters(7).Value = _AddFixedAdjustChargeTicketRequestInfo.nvStatus
            parameters(8) = New SqlParameter("@floatAdjustPercent", SqlDbType.Float)
            parameters(8).Value = _AddFixedAdjustChargeTicketRequestInfo.floatAdjustPercent
            parameters(9) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
            ' A null or empty locale falls back to "en", so the procedure always receives a
            ' locale.
            If String.IsNullOrEmpty(_AddFixedAdjustChargeTicketRequestInfo.nvLocaleId) Then
                parameters(9).Value = "en"
            Else
                parameters(9).Value = _AddFixedAdjustChargeTicketRequestInfo.nvLocaleId
            End If


            Try
                Dim result As String = CStr(SqlHelper.ExecuteScalar(strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddFixAdjustChargeTicket]", parameters))
                _AddFixedAdjustChargeTicketResponseInfo.ErrorCode = "000"
                _AddFixedAdjustChargeTicketResponseInfo.ErrorMessage = result
            Catch ex As SqlException
                Dim myValue As String = ex.Message

                ' A procedure-raised "001" here means the adjustment is refused and maps to the
                ' "ActionNotPermitted" key.
                If myValue = "001" Then
                    _AddFixedAdjustChargeTicketResponseInfo.ErrorCode = "001"
                    _AddFixedAdjustChargeTicketResponseInfo.ErrorMessage = "ActionNotPermitted"
                Else
                    _AddFixedAdjustChargeTicketResponseInfo.ErrorCode = CStr(ex.Number)
                    _AddFixedAdjustChargeTicketResponseInfo.ErrorMessage = ex.Message
                End If

            Catch ex As Exception
                _AddFixedAdjustChargeTicketResponseInfo.ErrorCode = "111"
                _AddFixedAdjustChargeTicketResponseInfo.ErrorMessage = ex.Message
            Finally
                parameters = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Returns the PVT status row for a ticket from GTKT_SP_ADP_GetPVTStatus. Unlike the pay
        ''' methods, it never throws: errors become code "120" with level "ERROR".
        ''' </summary>
        Public Function GetPVTStatusADP(ByVal objRequest As GetPVTStatusRequest) As GetPVTStatusResponse
            Dim parameters(0) As SqlParameter
            parameters(0) = New SqlParameter("@nv_TicketNumber", SqlDbType.NVarChar, 20)
            parameters(0).Value = objRequest.TicketNumber

            Dim objResponse As New GetPVTStatusResponse
            Dim dr As SqlDataReader = Nothing
            Try
                dr = SqlHelper.ExecuteReader(strConnStr, "GTKT_SP_ADP_GetPVTStatus", parameters)
                With objResponse
                    ' When the procedure returns no row, the response is returned with its default
                    ' field values rather than an error code.
                    If (dr.Read()) Then
                        ' ResponseCode is a string in this response type, so the code column is
                        ' converted to text, and the error path uses "120" as text too.
                        .ResponseCode = CType(dr("Code"), String)
                        .ResponseLevel = CType(dr("Level"), String)
                        .ResponseMessage = CType(dr("Message"), String)
                        .IssuedDate = CType(dr("IssuedDate"), Date)
                    End If
                End With
            Catch ex As Exception
                With objResponse
                    .ResponseCode = CStr(120)
                    .ResponseLevel = "ERROR"
                    .ResponseMessage = "Internal Error"
                End With
            Finally
                If dr IsNot Nothing Then dr.Close()
                parameters = Nothing
            End Try

            Return objResponse
        End Function

    End Class


End Namespace
