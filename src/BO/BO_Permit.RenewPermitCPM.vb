' Renews a permit found by its nine-character number once a payment has been made, and separately
' posts a fixed adjustment charge to a permit. RenewPermitCPM first validates the request and
' looks the permit up. It then fetches the renewal price and the per-organisation limits from
' BO_ConfigurationSettings, and returns a numbered error before any data is written. Only after
' every check passes does it open one connection and transaction that renews the permit, may
' record an overpayment as a balance adjustment, and posts the payment event and payment entry,
' then commits or rolls back all of them together. AddFixedAdjustChargePermit reads its inputs
' from _AddFixedAdjustChargePermitRequestInfo and writes its result into
' _AddFixedAdjustChargePermitResponseInfo, so the request field must be filled before the call and
' the response read after it.
Imports torriZa.DAL
Imports System.Data.SqlClient

Namespace BO
Partial Public Class BO_Permit
    Implements IDisposable
    ''' <summary>
    ''' Returns the same responseStruct it receives by reference. Each early exit fills ObjRes with
    ''' an ERROR level, a code from 601 to 608 and a message, and the success paths set code 000. A
    ''' failure inside the database transaction is not returned; it is rethrown after the rollback.
    ''' </summary>
    Public Function RenewPermitCPM(ByVal objRequest As RenewPermitRequest, ByRef responseStruct As RenewPermitResponseStruct) As RenewPermitResponseStruct
        responseStruct.LogStr &= "Start of call to RenewPermitCPM function in BO_Permit" + vbCrLf
        responseStruct.ObjRes = New RenewPermitResponse

        Dim prams As SqlClient.SqlParameter()
        ' This one timestamp serves as "now" for every date-window check and as the payment event
        ' time, so all the checks use the same instant however long the database calls take.
        Dim dtStartTime As DateTime = DateTime.Now
        Dim serverTimeTolerance, daysAfterExpiry, daysToExpiry, intADPUserID, intADPPaymentTypeID As Integer
        Dim sqlTrans As SqlTransaction
        Dim paymentAmount, Amount As Decimal
        Dim chargeAdminFee As Boolean
        Dim processPaymentFromADSite As Boolean
        chargeAdminFee = False
        Dim Notes As String = ""

        Dim reader As SqlDataReader
        Dim permitRenewalDates As RenewalDates
        Dim noteString As String = ""
        Dim intPermitID As Integer
        Dim intOrganisationId As Integer
        Dim dtDateOfApplication As DateTime
        Dim dtValidUntil As DateTime
        ' The default of True is always replaced by the value from the permit row before it is
        ' read. It decides whether the payment steps run after the renewal.
        processPaymentFromADSite = True

        ' Rejects with 607 unless the number has exactly nine characters; no database call has
        ' been made at this point.
        If (String.IsNullOrEmpty(objRequest.permitNumber) OrElse (objRequest.permitNumber.Length <> 9)) Then
            'Permit Number is empty or incorrect
            responseStruct.ObjRes.ResponseCode = CStr(607)
            responseStruct.ObjRes.ResponseLevel = "ERROR"
            responseStruct.ObjRes.ResponseMessage = "Permit number not valid."
            Return responseStruct
        ElseIf (Not IsDate(objRequest.paymentDate) Or String.IsNullOrEmpty(objRequest.transactionID)) Then
            'Payment data is invalid
            responseStruct.ObjRes.ResponseCode = CStr(606)
            responseStruct.ObjRes.ResponseLevel = "ERROR"
            responseStruct.ObjRes.ResponseMessage = "Invalid Payment Details"
            Return responseStruct
        Else
            ' Twenty slots (0 to 19) for the search procedure; only the permit number and the
            ' locale are set, and the other slots stay Nothing.
            prams = New SqlParameter(19) {}
            prams(3) = New SqlParameter("@nv_PermitNumber", SqlDbType.NVarChar, 20)
            prams(3).Value = objRequest.permitNumber

            prams(19) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
            prams(19).Value = "en"
            responseStruct.LogStr &= "SqlParameter array loaded, calling GTKT_SP_SearchPermitsNew " + vbCrLf
            reader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_SearchPermitsNew", prams)

            ' No row means no permit matched the number, so the reader is closed before 601 is
            ' returned. Only the first row is used when several match.
            If Not reader.Read() Then
                reader.Close()
                responseStruct.ObjRes.ResponseCode = CStr(601)
                responseStruct.ObjRes.ResponseLevel = "ERROR"
                responseStruct.ObjRes.ResponseMessage = "Permit not found"
                Return responseStruct
            Else
                ' Permit id, organisation, validity end and the payment flag are copied out before
                ' the reader is closed, because each later call opens a new reader.
                intPermitID = CInt(reader("int_PermitID"))
                intOrganisationId = CInt(reader("int_OrganisationId"))
                dtDateOfApplication = CDate(reader("dt_DateOfApplication"))
                dtValidUntil = CDate(reader("dt_ValidUntil"))
                processPaymentFromADSite = CBool(reader("ProcessPayment_ADWebSite"))
                reader.Close()
                responseStruct.LogStr &= "finished call to GTKT_SP_SearchPermitsNew. " + vbCrLf

                'Calculate paymentAmount for permit
                prams = New SqlParameter(14) {}
                prams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar)
                prams(0).Value = "GetRenewPermitCalculation"
                prams(1) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
                prams(1).Value = intPermitID
                prams(2) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
                prams(2).Value = "en"
                responseStruct.LogStr &= "SqlParameter array loaded, calling GTKT_SP_PermitPaymentCalculation_Renew " + vbCrLf

                reader = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_PermitPaymentCalculation_Renew", prams)
                ' If the calculation returns no row, paymentAmount keeps its default of zero.
                If reader.Read() Then
                    paymentAmount = reader("monTotalPayment")
                End If
                reader.Close()
                responseStruct.LogStr &= "finished call to GTKT_SP_PermitPaymentCalculation_Renew. " + vbCrLf

                'validate payment amount
                If (paymentAmount > objRequest.amount) Then
                    responseStruct.ObjRes.ResponseCode = CStr(602)
                    responseStruct.ObjRes.ResponseLevel = "ERROR"
                    responseStruct.ObjRes.ResponseMessage = "Payment amount less than Permit Cost"
                    Return responseStruct
                Else
                    'get value for days to expiry from config table
                    responseStruct.LogStr &= "getting DaysToExpiry, ServerTimeTolerance, DaysAfterExpiry and AttendantID from config table, using BO_ConfigurationSettings. " + vbCrLf
                    ' One configuration object is reused for every organisation-level lookup
                    ' below. intOrganisationId is set again before each group of getters.
                    Dim objConfig As New BO_ConfigurationSettings
                    objConfig.intOrganisationId = intOrganisationId
                    daysToExpiry = objConfig.getDaysToExpiryByOrgId()

                    ' Renewal opens only within daysToExpiry days of expiry. For example, with
                    ' daysToExpiry 30 and a permit valid for 40 more days, the permit date is
                    ' later than the date 30 days ahead, so 603 is returned. At 25 days left the
                    ' check passes.
                    If (dtValidUntil.Date > dtStartTime.AddDays(daysToExpiry).Date) Then
                        'Permit has already been created and is within days to expiry limit
                        responseStruct.ObjRes.ResponseCode = CStr(603)
                        responseStruct.ObjRes.ResponseLevel = "ERROR"
                        responseStruct.ObjRes.ResponseMessage = "Permit already issued, not yet renewable"
                        Return responseStruct
                    End If

                    'get value for server time tolerance from config table
                    objConfig.intOrganisationId = intOrganisationId
                    ' The tolerance is added as seconds, so a client clock slightly ahead of the
                    ' server still passes.
                    serverTimeTolerance = objConfig.getServerTimeToleranceByOrgId()

                    'validate payment date after date verify
                    If objRequest.paymentDate > dtStartTime.AddSeconds(serverTimeTolerance) Then
                        'Payment date is set in the future
                        responseStruct.ObjRes.ResponseCode = CStr(604)
                        responseStruct.ObjRes.ResponseLevel = "ERROR"
                        responseStruct.ObjRes.ResponseMessage = "Payment date in the future not allowed"
                        Return responseStruct
                    End If

                    'get value for days after expiry from config table
                    objConfig.intOrganisationId = intOrganisationId
                    daysAfterExpiry = objConfig.getDaysAfterExpiryByOrgId()

                    'check if validuntil is within the days after expiry limit 
                    If (dtValidUntil.Date < dtStartTime.AddDays(daysAfterExpiry * -1).Date) Then
                        'Expiry Days Exceeded
                        responseStruct.ObjRes.ResponseCode = CStr(605)
                        responseStruct.ObjRes.ResponseLevel = "ERROR"
                        responseStruct.ObjRes.ResponseMessage = "Permit has expired and period for renewal has elapsed"
                        Return responseStruct
                    End If
                    'validate payment amount after permit details have been checjed.

                    If objRequest.amount > paymentAmount Then
                        Amount = objRequest.amount - paymentAmount
                        ' The excess may be at most 5% of the price. For example, with a price of
                        ' 100, a payment of 104 leaves 4, which is within 5 and passes. A payment
                        ' of 106 leaves 6 and returns 608.
                        If Amount > (paymentAmount * 0.05) Then
                            responseStruct.ObjRes.ResponseCode = CStr(608)
                            responseStruct.ObjRes.ResponseLevel = "ERROR"
                            responseStruct.ObjRes.ResponseMessage = "Additional Fees applied to Permit Cost may not be correct"
                            Return responseStruct
                        End If
                    End If

                    'determine attendant id using payment identifier
                    If Not String.IsNullOrEmpty(objRequest.paymentIdentifier) Then
                        If objRequest.paymentIdentifier.Trim().ToLower() = "kiosk" Then
                            objConfig.intOrganisationId = intOrganisationId
                            intADPUserID = objConfig.getKioskUserIDByOrgId()
                            intADPPaymentTypeID = objConfig.getKioskPaymentTypeByOrgId()
                            chargeAdminFee = True
                        ElseIf objRequest.paymentIdentifier.Trim().ToLower() = "webuser" Then
                            objConfig.intOrganisationId = intOrganisationId
                            intADPUserID = objConfig.getWebUserIDByOrgId()
                            intADPPaymentTypeID = objConfig.getWebPaymentTypeByOrgId()
                        End If
                    Else
                        objConfig.intOrganisationId = intOrganisationId
                        intADPUserID = objConfig.getADPUserIDByOrgId()
                        intADPPaymentTypeID = objConfig.getADPPaymentTypeByOrgId()
                    End If

                    responseStruct.LogStr &= "finished getting DaysToExpiry, ServerTimeTolerance, DaysAfterExpiry and AttendantID from config table. " + vbCrLf

                    Dim intNewStage As Integer

                    ' Both branches fetch the same renewal dates. They differ only in the stage:
                    ' 114 when the permit is still valid today or later, and 115 when it has
                    ' already expired.
                    If dtValidUntil.Date >= dtStartTime.Date Then
                        permitRenewalDates = getPermitRenewDate(intPermitID)
                        intNewStage = 114 'change if permit is renewed after days to expiry
                    Else
                        permitRenewalDates = getPermitRenewDate(intPermitID)
                        intNewStage = 115
                    End If

                    'process payment and set ad site processPayment value
                    Notes = "Eastbay Renew Permit web service payment. TransactionID: " + objRequest.transactionID + "; Amount Paid: " + CStr(objRequest.amount)
                    noteString = "Permit: " + objRequest.permitNumber + " renewed on: " + CStr(objRequest.paymentDate)
                    ' Kiosk details are appended only on the kiosk path and only when both KioskID
                    ' and KioskPayDateTime are present.
                    If chargeAdminFee AndAlso (Not String.IsNullOrEmpty(objRequest.KioskID) And Not String.IsNullOrEmpty(objRequest.KioskPayDateTime)) Then
                        Notes = Notes + "; KioskID: " + objRequest.KioskID + "; Kiosk Payment Date & Time: " + objRequest.KioskPayDateTime
                        noteString = noteString + "; KioskID: " + objRequest.KioskID
                    End If

                    responseStruct.LogStr &= "connecting to db and begining transaction to renew and pay permit. " + vbCrLf

                    ' Every write below runs on this one connection and transaction, so the
                    ' renewal, the adjustment and the payment either all commit or all roll back.
                    Dim sqlConAndTrans As New SqlConnection(BO_Common.strConnStr)
                    sqlConAndTrans.Open()
                    sqlTrans = sqlConAndTrans.BeginTransaction

                    Try
                        ' Sixteen slots; slots 8 and 9 are left unset.
                        prams = New SqlParameter(15) {}
                        prams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
                        prams(0).Value = intADPUserID

                        prams(1) = New SqlParameter("@intPermitID", SqlDbType.Int)
                        prams(1).Value = intPermitID
                        'Renewed from
                        prams(2) = New SqlParameter("@dtIssueDate", SqlDbType.DateTime)
                        ' The new start and end dates come from getPermitRenewDate, while the date
                        ' of application is the payment date.
                        prams(2).Value = permitRenewalDates.startDate

                        prams(3) = New SqlParameter("@dtValidUntil", SqlDbType.DateTime)
                        prams(3).Value = permitRenewalDates.endDate

                        prams(4) = New SqlParameter("@dtDOA", SqlDbType.DateTime)
                        prams(4).Value = objRequest.paymentDate

                        prams(5) = New SqlParameter("@strNotes", SqlDbType.NVarChar, 100)
                        prams(5).Value = noteString

                        prams(6) = New SqlParameter("@strEventNotes", SqlDbType.NVarChar, 100)
                        prams(6).Value = noteString

                        prams(7) = New SqlParameter("@intNewStageID", SqlDbType.Int)
                        prams(7).Value = intNewStage

                        prams(10) = New SqlParameter("@boolIsSaveStage", SqlDbType.Bit)
                        prams(10).Value = True

                        prams(11) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 20)
                        prams(11).Value = "Open"

                        prams(12) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 20)
                        prams(12).Value = "RenewPermit"

                        prams(13) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
                        prams(13).Value = 5

                        prams(14) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
                        prams(14).Value = 20

                        prams(15) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
                        prams(15).Value = "en"

                        ' The renewal runs before any payment step in the same transaction. Its
                        ' return value is ignored; failure is detected only through an exception.
                        SqlHelper.ExecuteScalar(sqlTrans, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PermitRenew]", prams)

                        ' When the permit row disables payment processing, the renewal is
                        ' committed on its own and the success message says no payment was
                        ' processed.
                        If processPaymentFromADSite Then

                            'if permit fee has variance
                            If objRequest.amount > paymentAmount Then

                                'adjust permit cost
                                prams = New SqlParameter(13) {}

                                prams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
                                prams(0).Value = intADPUserID

                                prams(1) = New SqlParameter("@intPermitID", SqlDbType.Int)
                                prams(1).Value = intPermitID

                                prams(2) = New SqlParameter("@AdjustedAmount", SqlDbType.Money)
                                prams(2).Value = Amount

                                prams(3) = New SqlParameter("@strNotes", SqlDbType.NText)
                                prams(3).Value = "Admin Fee applied during Online Permit Renewal: " + objRequest.permitNumber

                                prams(4) = New SqlParameter("@intNewStageID", SqlDbType.Int)
                                prams(4).Value = 105

                                prams(7) = New SqlParameter("@boolIsSaveStage", SqlDbType.Bit)
                                prams(7).Value = True

                                prams(8) = New SqlParameter("@intNextStageIfBalanceZero", SqlDbType.Int)
                                prams(8).Value = 0

                                prams(9) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 10)
                                prams(9).Value = "Open"

                                prams(10) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 50)
                                prams(10).Value = "AdjustPermitBalance"

                                prams(11) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
                                prams(11).Value = 30

                                prams(12) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
                                prams(12).Value = 20

                                prams(13) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
                                prams(13).Value = "en"

                                SqlHelper.ExecuteScalar(sqlTrans, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AdjustPermitBalance]", prams)

                            End If

                            'pay Permit
                            prams = New SqlParameter(45) {}

                            ' Forty-six slots shared by both pay calls below. Only the indexes
                            ' assigned here are filled; the rest stay Nothing.
                            prams(0) = New SqlParameter("@int_PermitID", SqlDbType.Int)
                            prams(0).Value = intPermitID

                            prams(1) = New SqlParameter("@int_AttendantID", SqlDbType.Int)
                            prams(1).Value = intADPUserID


                            prams(2) = New SqlParameter("@dt_EventDateTime", SqlDbType.DateTime)
                            prams(2).Value = dtStartTime

                            prams(3) = New SqlParameter("@ntxt_EventNotes", SqlDbType.NText)
                            prams(3).Value = Notes

                            prams(4) = New SqlParameter("@int_StageID", SqlDbType.Int)
                            prams(4).Value = 105

                            prams(5) = New SqlParameter("@int_PaymentTypeID", SqlDbType.Int)
                            prams(5).Value = intADPPaymentTypeID

                            prams(19) = New SqlParameter("@bit_SMSforDriver", SqlDbType.Bit)
                            prams(19).Value = False

                            'cost amount
                            prams(22) = New SqlParameter("@mon_PermitCost", SqlDbType.Money)
                            prams(22).Value = paymentAmount

                            prams(23) = New SqlParameter("@mon_PermitCost_Display", SqlDbType.NVarChar, 20)
                            ' The cost display value adds any accepted excess back to the price.
                            ' For example, a price of 100 with an excess of 4 displays 104, which
                            ' equals the amount paid. Without an overpayment it shows the bare
                            ' price.
                            prams(23).Value = paymentAmount + Amount

                            'Total amount
                            prams(26) = New SqlParameter("@mon_PermitTotal", SqlDbType.Money)
                            prams(26).Value = objRequest.amount

                            prams(27) = New SqlParameter("@mon_PermitTotal_Display", SqlDbType.NVarChar, 20)
                            prams(27).Value = objRequest.amount

                            prams(29) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
                            prams(29).Value = 8

                            prams(30) = New SqlParameter("@intEventDescID", SqlDbType.Int)
                            prams(30).Value = 8

                            prams(32) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
                            prams(32).Value = "PayPermit"

                            prams(33) = New SqlParameter("@bitPayment", SqlDbType.Bit)
                            prams(33).Value = True

                            prams(35) = New SqlParameter("@intNextStage", SqlDbType.Int)
                            ' The payment moves the permit to the same stage chosen for the
                            ' renewal, 114 or 115.
                            prams(35).Value = intNewStage

                            prams(37) = New SqlParameter("@nv_Operation", SqlDbType.NVarChar, 100)

                            prams(38) = New SqlParameter("@intEventID", SqlDbType.Int)
                            prams(38).Value = 0

                            prams(40) = New SqlParameter("@nv_TRef", SqlDbType.NVarChar, 50)
                            ' An empty transaction id would be sent as a database null instead of
                            ' an empty string.
                            prams(40).Value = IIf(objRequest.transactionID.Equals(String.Empty), Convert.DBNull, objRequest.transactionID)

                            prams(43) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)
                            prams(43).Value = "en"

                            prams(44) = New SqlParameter("@dtPaymentDate", SqlDbType.DateTime)
                            prams(44).Value = objRequest.paymentDate

                            Try
                                Dim eventResult As String = String.Empty
                                Dim eventID As Long = 0
                                ' The same procedure is called twice with the same array. The
                                ' first call, with the event operation, returns the new event id;
                                ' the second, with the payment operation, receives that id in
                                ' @intEventID so the payment entry links to the event.
                                prams(37).Value = "payPermitEventEntry"
                                eventID = CInt(SqlHelper.ExecuteScalar(sqlTrans, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPermit]", prams))

                                prams(37).Value = "payPermitPaymentEntry"
                                prams(38).Value = eventID
                                eventResult = SqlHelper.ExecuteScalar(sqlTrans, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PayPermit]", prams)

                                responseStruct.ObjRes.ResponseCode = "000"
                                responseStruct.ObjRes.ResponseMessage = eventResult
                            Catch ex As SqlException
                                ' The procedure signals known conditions through the error message
                                ' text, "001" or "100". Any other SQL error passes its error
                                ' number and message through.
                                Select Case ex.Message
                                    Case "001" 'Stage has been changed by another user, action not permitted.
                                        responseStruct.ObjRes.ResponseCode = "001"
                                        responseStruct.ObjRes.ResponseMessage = "This action is not now permitted on this Permit as another user has moved it into a state where this action is not permitted."
                                    Case "100" 'Error Code is 100: when the stage (sprint 12) id is not in the next allowed stage list.
                                        responseStruct.ObjRes.ResponseCode = "100"
                                        responseStruct.ObjRes.ResponseMessage = "This operation is not permitted on this Permit, due to the fact that the stage in which this Permit is going to be moved is not in the list of next allowed stage list."
                                    Case Else
                                        responseStruct.ObjRes.ResponseCode = ex.Number
                                        responseStruct.ObjRes.ResponseMessage = ex.Message
                                End Select
                                ' Rethrowing sends control to the outer catch, which rolls back
                                ' the renewal and any adjustment as well. The codes set here are
                                ' written into responseStruct before the exception leaves the
                                ' method.
                                Throw ex
                            Catch ex As Exception
                                responseStruct.ObjRes.ResponseCode = "111"
                                responseStruct.ObjRes.ResponseMessage = ex.Message
                                Throw ex
                            Finally
                                prams = Nothing
                            End Try

                        Else
                            responseStruct.ObjRes.ResponseCode = "000"
                            responseStruct.ObjRes.ResponseLevel = "INFO"
                            responseStruct.ObjRes.ResponseMessage = "Permit has been renewed successfully without processing payment"
                        End If

                        ' The commit is reached only when every step above finished without an
                        ' exception.
                        sqlTrans.Commit()

                    Catch ex As Exception
                        ' The rollback undoes every write made on sqlTrans, then the exception
                        ' propagates to the caller.
                        sqlTrans.Rollback()
                        Throw ex
                    Finally
                        ' The connection is closed on the success path and the failure path alike.
                        sqlConAndTrans.Close()
                    End Try

                    Return responseStruct

                End If

            End If
        End If

    End Function


    ''' <summary>
    ''' Takes no arguments and returns nothing. Errors are not thrown but recorded as ErrorCode and
    ''' ErrorMessage, so a caller must check ErrorCode ("000" means success).
    ''' </summary>
    Public Sub AddFixedAdjustChargePermit()
        Dim params As SqlParameter()

        ' Eleven slots; index 10 is never assigned.
        params = New SqlParameter(10) {}

        params(0) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
        params(0).Value = _AddFixedAdjustChargePermitRequestInfo.intPermitID

        params(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        params(1).Value = _AddFixedAdjustChargePermitRequestInfo.intAttendantID

        params(2) = New SqlParameter("@dtEventDateTime", SqlDbType.DateTime)
        params(2).Value = _AddFixedAdjustChargePermitRequestInfo.dtEventDateTime

        params(3) = New SqlParameter("@intStageID", SqlDbType.Int)
        params(3).Value = _AddFixedAdjustChargePermitRequestInfo.intStageID

        params(4) = New SqlParameter("@monNewBalance", SqlDbType.Money)
        params(4).Value = _AddFixedAdjustChargePermitRequestInfo.monNewBalance

        params(5) = New SqlParameter("@intEventDescID", SqlDbType.Int)
        params(5).Value = _AddFixedAdjustChargePermitRequestInfo.intEventDesc

        params(6) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
        params(6).Value = _AddFixedAdjustChargePermitRequestInfo.intEventType

        params(7) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 100)
        params(7).Value = _AddFixedAdjustChargePermitRequestInfo.nvStatus

        params(8) = New SqlParameter("@floatAdjustPercent", SqlDbType.Float)
        params(8).Value = _AddFixedAdjustChargePermitRequestInfo.floatAdjustPercent

        params(9) = New SqlParameter("@nvLocaleId", SqlDbType.NVarChar, 10)

        ' A missing locale defaults to "en", the same locale the renewal path always sends.
        If String.IsNullOrEmpty(_AddFixedAdjustChargePermitRequestInfo.nvLocaleId) Then
            params(9).Value = "en"
        Else
            params(9).Value = _AddFixedAdjustChargePermitRequestInfo.nvLocaleId
        End If


        Try
            Dim ID As String
            ' Opens its own connection instead of a transaction. The scalar the procedure returns
            ' is reported as the success message.
            ID = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddFixAdjustChargePermit]", params)
            _AddFixedAdjustChargePermitResponseInfo.ErrorCode = "000"
            _AddFixedAdjustChargePermitResponseInfo.ErrorMessage = ID
        Catch ex As SqlClient.SqlException
            ' As in the renewal path, message "001" is the procedure's own signal. Other SQL
            ' errors report their number and message, and non-SQL failures report 111. None of
            ' these is rethrown.
            Select Case ex.Message
                Case "001"
                    _AddFixedAdjustChargePermitResponseInfo.ErrorCode = "001"
                    _AddFixedAdjustChargePermitResponseInfo.ErrorMessage = "WSAddFixedAdjuctChargePermit"
                Case Else
                    _AddFixedAdjustChargePermitResponseInfo.ErrorCode = ex.Number
                    _AddFixedAdjustChargePermitResponseInfo.ErrorMessage = ex.Message
            End Select
        Catch ex As Exception
            _AddFixedAdjustChargePermitResponseInfo.ErrorCode = "111"
            _AddFixedAdjustChargePermitResponseInfo.ErrorMessage = ex.Message
        Finally
            params = Nothing
        End Try
    End Sub

End Class
End Namespace
