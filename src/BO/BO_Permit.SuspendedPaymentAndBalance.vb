' Each of the four members turns request data into SqlParameter arrays and runs a stored procedure
' through SqlHelper. The three Subs read their input from request-info members on the BO_Permit
' instance and return nothing. They write ErrorCode and ErrorMessage into matching response-info
' members, so callers must fill the request first and read the response afterwards. GetPermit
' takes a request object and returns a new response. It looks up a permit by number and, when one
' is found, runs a renewal fee calculation. It then decides renewability and payment from the fee,
' the permit's flags and the organisation's expiry window settings.
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports torriZa.BO
Imports System.Data.SqlTypes
Namespace BO
Partial Public Class BO_Permit
    Implements IDisposable

    ''' <summary>
    ''' Links a suspended payment to a permit and can move the permit's stage. The outcome goes only
    ''' into AssociateSuspendedPaymentForPermitResponseInfo: "000" plus the procedure's scalar text
    ''' on success, otherwise a mapped or raw SQL error code and message.
    ''' </summary>
    Public Sub AssociateSuspendedPaymentForPermit()
        Dim _arParams() As SqlParameter = New SqlParameter(17) {}

        Dim strResult As String
        _arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        _arParams(0).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intAttendantId
        _arParams(1) = New SqlParameter("@intPermitID", SqlDbType.Int)
        _arParams(1).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intPermitID
        _arParams(2) = New SqlParameter("@intUserAssignedTo", SqlDbType.Int)
        ' Zero means "not supplied" and is sent as database NULL, so a value of 0 never reaches
        ' the procedure. For example, intUserAssignedTo = 0 sends NULL, while 7 sends 7. The same
        ' rule applies to intReasonID and intSuspenseID.
        _arParams(2).Value = IIf(_AssociateSuspendedPaymentForPermitRequestInfo.intUserAssignedTo = 0, Convert.DBNull, _AssociateSuspendedPaymentForPermitRequestInfo.intUserAssignedTo)
        _arParams(3) = New SqlParameter("@intStageID", SqlDbType.Int)
        _arParams(3).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intStageID
        _arParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
        _arParams(4).Value = _AssociateSuspendedPaymentForPermitRequestInfo.strNotes
        _arParams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        _arParams(5).Value = IIf(_AssociateSuspendedPaymentForPermitRequestInfo.intReasonID = 0, Convert.DBNull, _AssociateSuspendedPaymentForPermitRequestInfo.intReasonID)
        _arParams(6) = New SqlParameter("@intSuspenseID", SqlDbType.Int)
        _arParams(6).Value = IIf(_AssociateSuspendedPaymentForPermitRequestInfo.intSuspenseID = 0, Convert.DBNull, _AssociateSuspendedPaymentForPermitRequestInfo.intSuspenseID)
        _arParams(7) = New SqlParameter("@mon_AmountEntered", SqlDbType.Money)
        _arParams(7).Value = _AssociateSuspendedPaymentForPermitRequestInfo.mon_AmountEntered
        _arParams(8) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar)
        _arParams(8).Value = _AssociateSuspendedPaymentForPermitRequestInfo.strStatus
        _arParams(9) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar)
        _arParams(9).Value = _AssociateSuspendedPaymentForPermitRequestInfo.strDescCol
        _arParams(10) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        _arParams(10).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intEventDescID
        _arParams(11) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        _arParams(11).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intEventTypeID
        _arParams(12) = New SqlParameter("@pintSecondEventDescID", SqlDbType.Int)
        _arParams(12).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intSecondEventDescID
        _arParams(13) = New SqlParameter("@intSourceType", SqlDbType.Int)
        _arParams(13).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intSourceType
        _arParams(14) = New SqlParameter("@intOperationID", SqlDbType.Int)
        _arParams(14).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intOperationID
        _arParams(15) = New SqlParameter("@intNextStage", SqlDbType.Int)
        _arParams(15).Value = _AssociateSuspendedPaymentForPermitRequestInfo.intNextStage
        _arParams(16) = New SqlParameter("@isSaveStage", SqlDbType.Bit)
        _arParams(16).Value = _AssociateSuspendedPaymentForPermitRequestInfo.isSaveStage
        Try
            ' ExecuteScalar returns the first column of the first row. On success, that text is
            ' reported back to the caller as the ErrorMessage beside code "000".
            strResult = SqlHelper.ExecuteScalar(torriZa.BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AssociateSuspendedPaymentForPermit]", _arParams)
            AssociateSuspendedPaymentForPermitResponseInfo.ErrorCode = "000"
            AssociateSuspendedPaymentForPermitResponseInfo.ErrorMessage = strResult
        Catch ex As SqlException
            ' The procedure signals business-rule failures by raising an error whose message is
            ' exactly "001" or "100". The exact message text is compared, and each of these two
            ' codes is swapped for a user-facing sentence.
            Dim expError As String = ex.Message
            If expError = "001" Then
                AssociateSuspendedPaymentForPermitResponseInfo.ErrorCode = "001"
                AssociateSuspendedPaymentForPermitResponseInfo.ErrorMessage = "This action is not now permitted on this Permit as another user has moved it into a state where this action is not permitted. Please check the Permit history to determine what action has been taken."
            ElseIf expError = "100" Then
                AssociateSuspendedPaymentForPermitResponseInfo.ErrorCode = "100"
                AssociateSuspendedPaymentForPermitResponseInfo.ErrorMessage = "This operation is not permitted on this Permit, due to the fact that the stage in which this Permit is going to be moved is not in the list of next allowed stage list."
            Else
                ' Any other SQL error is passed through as SQL Server's error number and its
                ' original message.
                AssociateSuspendedPaymentForPermitResponseInfo.ErrorCode = ex.Number
                AssociateSuspendedPaymentForPermitResponseInfo.ErrorMessage = ex.Message
            End If
            Exit Sub
        Catch ex As Exception
            ' Errors that are not SQL errors are reported under the fixed code "111" with the
            ' exception's message.
            _AssociateSuspendedPaymentForPermitResponseInfo.ErrorCode = "111"
            _AssociateSuspendedPaymentForPermitResponseInfo.ErrorMessage = ex.Message
            Exit Sub
        Finally
            'FREEING MEMORY
            _arParams = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Applies a balance adjustment to a permit, with optional stage change, event logging and
    ''' locale. It reports through _AdjustPermitBalanceResponseInfo using the same
    ''' "000"/mapped/raw-number scheme as the method above.
    ''' </summary>
    Public Sub AdjustPermitBalance()
        Dim _arParams() As SqlParameter = New SqlParameter(13) {}
        Dim strResult As String

        _arParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
        _arParams(0).Value = _AdjustPermitBalanceRequestInfo.intAttendantID
        _arParams(1) = New SqlParameter("@intPermitID", SqlDbType.Int)
        _arParams(1).Value = _AdjustPermitBalanceRequestInfo.intPermitID
        _arParams(2) = New SqlParameter("@AdjustedAmount", SqlDbType.Money)
        _arParams(2).Value = _AdjustPermitBalanceRequestInfo.AdjustedAmount
        _arParams(3) = New SqlParameter("@strNotes", SqlDbType.NText)
        ' A null or empty notes string is sent as SQL NULL rather than an empty string.
        ' String.IsNullOrEmpty handles Nothing without throwing.
        _arParams(3).Value = IIf(String.IsNullOrEmpty(_AdjustPermitBalanceRequestInfo.strNotes), SqlString.Null, _AdjustPermitBalanceRequestInfo.strNotes)
        _arParams(4) = New SqlParameter("@intNewStageID", SqlDbType.Int)
        _arParams(4).Value = _AdjustPermitBalanceRequestInfo.intNewStageId
        _arParams(5) = New SqlParameter("@intReasonID", SqlDbType.Int)
        _arParams(5).Value = _AdjustPermitBalanceRequestInfo.intReasonID
        _arParams(6) = New SqlParameter("@boolIsSaveStage", SqlDbType.Bit)
        _arParams(6).Value = _AdjustPermitBalanceRequestInfo.boolIsSaveStage
        ' Because a size is given, at most 10 characters of the status are sent. The description
        ' column below is limited to 50.
        _arParams(7) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 10)
        _arParams(7).Value = _AdjustPermitBalanceRequestInfo.pstrStatus
        _arParams(8) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 50)
        _arParams(8).Value = _AdjustPermitBalanceRequestInfo.pstrDescCol
        _arParams(9) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
        _arParams(9).Value = _AdjustPermitBalanceRequestInfo.pintEventDescID
        _arParams(10) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
        _arParams(10).Value = _AdjustPermitBalanceRequestInfo.pintEventTypeID
        ' This stage ID is passed separately from intNewStageID, so the procedure can be given a
        ' different target stage for when the adjustment leaves a zero balance.
        _arParams(11) = New SqlParameter("@intNextStageIfBalanceZero", SqlDbType.Int)
        _arParams(11).Value = _AdjustPermitBalanceRequestInfo.intNextStageIfBalanceZero
        _arParams(12) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
        _arParams(12).Value = _AdjustPermitBalanceRequestInfo.nvLocaleID

        Try
            strResult = SqlHelper.ExecuteScalar(torriZa.BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AdjustPermitBalance]", _arParams)
            _AdjustPermitBalanceResponseInfo.ErrorCode = "000"
            _AdjustPermitBalanceResponseInfo.ErrorMessage = strResult
        Catch ex As SqlException
            Dim expError As String = ex.Message
            ' Only "100" is mapped here, and it maps to the short key "WSStageNotSetup" rather
            ' than a full sentence. That key is returned as the message text.
            If expError = "100" Then
                _AdjustPermitBalanceResponseInfo.ErrorCode = "100"
                _AdjustPermitBalanceResponseInfo.ErrorMessage = "WSStageNotSetup"
            Else
                _AdjustPermitBalanceResponseInfo.ErrorCode = ex.Number
                _AdjustPermitBalanceResponseInfo.ErrorMessage = ex.Message
            End If
            Exit Sub
        Catch ex As Exception
            _AdjustPermitBalanceResponseInfo.ErrorCode = "111"
            _AdjustPermitBalanceResponseInfo.ErrorMessage = ex.Message
            Exit Sub
        Finally
            'FREEING MEMORY
            _arParams = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Stores a payment receipt for an object, optionally with a file attachment, and records the
    ''' stage and event details. Success gives code "000" with an empty message. Only SqlException
    ''' is caught here; any other exception propagates to the caller.
    ''' </summary>
    Public Sub AddReceiptDocument()
        Dim _arParams() As SqlParameter = New SqlParameter(15) {}
        Dim strResult As String = String.Empty
        Try

            _arParams(0) = New SqlParameter("@intObjectID", SqlDbType.BigInt)
            _arParams(0).Value = _AddPermitReceiptRequestInfo.intObjectID
            _arParams(1) = New SqlParameter("@intAttendantID", SqlDbType.BigInt)
            _arParams(1).Value = _AddPermitReceiptRequestInfo.intAttendantID
            _arParams(2) = New SqlParameter("@binAttachment", SqlDbType.Image)
            ' The attachment arrives as a base64 string. An empty string sends database NULL, and
            ' anything else is decoded to bytes for the Image parameter. Text that is not valid
            ' base64 makes Convert.FromBase64String throw a FormatException, which is not handled
            ' by the SqlException catch below.
            If _AddPermitReceiptRequestInfo.binAttachment.Equals(String.Empty) Then
                _arParams(2).Value = Convert.DBNull
            Else
                _arParams(2).Value = Convert.FromBase64String(_AddPermitReceiptRequestInfo.binAttachment)
            End If
            _arParams(3) = New SqlParameter("@nvOriginalFileName", SqlDbType.NVarChar, 100)
            _arParams(3).Value = _AddPermitReceiptRequestInfo.nvOriginalFileName
            _arParams(4) = New SqlParameter("@intSourceType", SqlDbType.BigInt)
            _arParams(4).Value = _AddPermitReceiptRequestInfo.intSourceType
            _arParams(5) = New SqlParameter("@monPaidAmount", SqlDbType.Money)
            _arParams(5).Value = _AddPermitReceiptRequestInfo.monPaidAmount
            _arParams(6) = New SqlParameter("@bIsSaveStage", SqlDbType.Bit)
            _arParams(6).Value = _AddPermitReceiptRequestInfo.boolIsSaveStage
            _arParams(7) = New SqlParameter("@intOperationID", SqlDbType.Int)
            _arParams(7).Value = _AddPermitReceiptRequestInfo.intOperationID
            _arParams(8) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 500)
            _arParams(8).Value = _AddPermitReceiptRequestInfo.pstrDescCol
            _arParams(9) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
            _arParams(9).Value = _AddPermitReceiptRequestInfo.pintEventDescID
            _arParams(10) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
            _arParams(10).Value = _AddPermitReceiptRequestInfo.pintEventTypeID
            _arParams(11) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 500)
            _arParams(11).Value = _AddPermitReceiptRequestInfo.pstrStatus
            _arParams(12) = New SqlParameter("@intNextStageID", SqlDbType.Int)
            _arParams(12).Value = _AddPermitReceiptRequestInfo.intNextStageID
            _arParams(13) = New SqlParameter("@strNotes", SqlDbType.NVarChar)
            _arParams(13).Value = _AddPermitReceiptRequestInfo.strNotes
            _arParams(14) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar)
            _arParams(14).Value = _AddPermitReceiptRequestInfo.nvLocaleID
            ' ExecuteNonQuery's row count is ignored; the response depends only on whether an
            ' exception is thrown.
            SqlHelper.ExecuteNonQuery(torriZa.BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_AddReceipt]", _arParams)

            AddPermitReceiptResponseInfo.ErrorCode = "000"
            AddPermitReceiptResponseInfo.ErrorMessage = ""
        Catch ex As SqlException
            ' Every SQL error is reported unchanged, as its number and message, with no special
            ' codes mapped.
            AddPermitReceiptResponseInfo.ErrorCode = ex.Number
            AddPermitReceiptResponseInfo.ErrorMessage = ex.Message
            Exit Sub

        Finally
            'FREEING MEMORY
            _arParams = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns permit details and a renewal decision. ResponseCode 501 means a permit was found,
    ''' and 502 means it was not (bad number, no row, or the excluded permit type). No Catch is
    ''' present, so database errors reach the caller after the reader is closed.
    ''' </summary>
    Public Function GetPermit(ByVal objRequest As GetPermitRequest) As GetPermitResponse
        Dim objResponse As New GetPermitResponse()
        Dim dt As DateTime
        dt = DateTime.Now

        Dim _drObject As SqlDataReader = Nothing
        Dim _arParams() As SqlParameter
        Dim permitRenewable As Boolean = False
        ' Only slots 3 and 19 are filled for the search procedure; the remaining slots stay
        ' Nothing.
        _arParams = New SqlParameter(19) {}
        _arParams(3) = New SqlParameter("@nv_PermitNumber", SqlDbType.NVarChar, 20)
        _arParams(3).Value = objRequest.PermitNumber
        _arParams(19) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
        _arParams(19).Value = objRequest.LocaleID
        ' This check runs before any database call. A null number, or one shorter than 9
        ' characters such as "AB123" (5 characters), returns 502 immediately.
        If (String.IsNullOrEmpty(objRequest.PermitNumber) OrElse (objRequest.PermitNumber.Length < 9)) Then
            objResponse.ResponseCode = 502
            objResponse.ResponseLevel = "INFO"
            objResponse.ResponseMessage = "No Record found."
            Return objResponse
        End If

        Dim intPermitID As Integer
        Dim intStageID As Integer
        Dim intOrgID As Integer
        Dim dtValidUntil As DateTime
        Dim intPermitTypeID As Integer

        Try
            ' Only the first row is read. If no row comes back, intPermitID stays 0, and the check
            ' further down falls into the 502 branch.
            _drObject = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_SearchPermitsNew", _arParams)
            With objResponse
                If _drObject.Read Then
                    intPermitID = _drObject("int_PermitID")
                    .permitNumber = _drObject("nv_PermitNumber")
                    .type = _drObject("nv_PermitTypeName")
                    .issuedDate = _drObject("dt_DateIssued")
                    .stage = _drObject("nv_StageName")
                    .validUntil = _drObject("dt_ValidUntil")
                    .zone = _drObject("nv_ZoneName")
                    intStageID = _drObject("int_StageID")
                    intOrgID = _drObject("int_OrganisationId")
                    dtValidUntil = _drObject("dt_ValidUntil")
                    ' Renewable and ProcessPayment_ADWebSite may be NULL. In that case
                    ' permitRenewable and processPayment keep their default False.
                    If (_drObject("Renewable") IsNot DBNull.Value) Then
                        permitRenewable = _drObject("Renewable")
                    End If
                    If (_drObject("ProcessPayment_ADWebSite") IsNot DBNull.Value) Then
                        .processPayment = _drObject("ProcessPayment_ADWebSite")
                    End If
                    intPermitTypeID = _drObject("int_PermitTypeID")
                End If
                ' Permits of type 446 are treated as not found. The visible fields are blanked,
                ' both dates are set to the current time, and intPermitID is set to -1 so the next
                ' check takes the 502 branch.
                If (intPermitTypeID = 446) Then
                    intPermitID = -1
                    .permitNumber = ""
                    .type = ""
                    .issuedDate = dt
                    .stage = ""
                    .validUntil = dt
                    .zone = ""
                    .renewable = False
                    .processPayment = False
                End If
                If (intPermitID > 0) Then
                    _arParams = New SqlParameter(14) {}
                    _arParams(0) = New SqlParameter("@nvOperation", SqlDbType.BigInt)
                    _arParams(0).Value = "GetRenewPermitCalculation"
                    _arParams(1) = New SqlParameter("@intPermitID", SqlDbType.BigInt)
                    _arParams(1).Value = intPermitID
                    _arParams(2) = New SqlParameter("@nv_LocaleID", SqlDbType.NVarChar, 20)
                    _arParams(2).Value = objRequest.LocaleID
                    ' 501 is set here, before the fee lookup, so it is the final code whenever a
                    ' permit was found.
                    .ResponseCode = 501
                    .ResponseLevel = "INFO"
                    .ResponseMessage = "Record found"
                    ' The first reader must be closed before the variable is reused. The Finally
                    ' block closes only the reader the variable holds last.
                    _drObject.Close()
                    _drObject = SqlHelper.ExecuteReader(BO_Common.strConnStr, "GTKT_SP_PermitPaymentCalculation_Renew", _arParams)
                    If (_drObject.Read) Then
                        ' Only the first row of the calculation result supplies the renewal fee.
                        .renewalFees = _drObject("monTotalPayment")
                    End If
                    ' A permit with payment processing on and a fee of zero or less is made
                    ' non-renewable and non-payable. For example, a fee of 0 with processPayment
                    ' True clears all three flags. If processPayment is already False, a zero fee
                    ' does not affect the renewal decision.
                    If (.renewalFees <= 0 AndAlso .processPayment) Then
                        permitRenewable = False
                        .renewable = False
                        .processPayment = False
                    End If

                    If (permitRenewable = True) Then
                        ' intOrganisationId must be set before the two getters are called, because
                        ' they read the organisation's window settings.
                        Dim objConfigurationSettings As New BO_ConfigurationSettings
                        objConfigurationSettings.intOrganisationId = intOrgID
                        Dim configDTVU As Integer = objConfigurationSettings.getDaysToExpiryByOrgId()
                        Dim configDAVU As Integer = objConfigurationSettings.getDaysAfterExpiryByOrgId()
                        ' Renewal is allowed only while the valid-until date lies between today
                        ' minus the after-expiry days and today plus the to-expiry days. Both ends
                        ' are inclusive, and only the date part is compared. With 30 days before
                        ' and 10 days after, these cases work out as follows: expiry 20 days ahead
                        ' is renewable; 40 days ahead is not; 5 days past is renewable; 15 days
                        ' past is not.
                        If dtValidUntil.Date > dt.AddDays(configDTVU).Date Then
                            .renewable = False
                        ElseIf dtValidUntil.Date < dt.AddDays(configDAVU * (-1)).Date Then
                            .renewable = False
                        Else
                            .renewable = True
                        End If
                    Else
                        .renewable = False
                        .processPayment = False
                    End If

                    ' This keeps payment processing from ever being offered on a permit that
                    ' cannot be renewed.
                    If (.renewable = False) Then
                        .processPayment = False
                    End If
                Else
                    .ResponseCode = 502
                    .ResponseLevel = "INFO"
                    .ResponseMessage = "No Record found"
                End If
            End With
            ' Returning inside Try still runs the Finally block, so the reader is closed before
            ' the caller gets the response.
            Return objResponse
        Finally
            ' The null check covers the case where ExecuteReader throws before a reader is
            ' assigned.
            If _drObject IsNot Nothing Then
                _drObject.Close()
            End If
            _arParams = Nothing
        End Try
    End Function
End Class
End Namespace
