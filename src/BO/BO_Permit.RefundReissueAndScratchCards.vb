' Carries out permit refunds, reissues, scratch card permit edits and returns or revocations of
' scratch card books, plus a card authorisation helper. Each public method reads the request
' object held on this partial class, which the caller must fill in first. It maps that object's
' fields onto stored procedure parameters and runs one procedure through SqlHelper.ExecuteScalar.
' Results go back through the matching response object, not a return value: "000" on success, a
' short code when the procedure raises one of the known codes, the SQL error number for other
' database errors, and "111" for any other exception. The public methods catch every exception, so
' callers must check ErrorCode after each call.
#Region "Imports"

Imports System
Imports Microsoft.VisualBasic
Imports System.Web

Imports torriZa.DAL
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports RealexPayments.RealAuth
#End Region

Namespace BO

    Partial Public Class BO_Permit
        Implements IDisposable

#Region "Refund Payment Permit"
        ''' <summary>
        ''' Runs GTKT_SP_RefundPermit for the permit in the refund request. The amount also chooses
        ''' the operation: a RefundAmount of 0 sends "ClosePermit", while any other amount, such as
        ''' 12.50, sends "RefundPermit" with that amount as money.
        ''' </summary>
        Public Sub RefundPermitPayment()
            ' VB array bounds are inclusive, so (14) gives slots 0 to 14, and each one is filled
            ' below; adding a parameter means raising the bound as well.
            Dim sqlParams(14) As SqlParameter
            sqlParams(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
            sqlParams(0).Value = IIf(_RefundPermitPaymentRequestInfo.RefundAmount = 0, "ClosePermit", "RefundPermit")
            sqlParams(1) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParams(1).Value = _RefundPermitPaymentRequestInfo.intAttendantID
            sqlParams(2) = New SqlParameter("@intPermitID", SqlDbType.Int)
            sqlParams(2).Value = _RefundPermitPaymentRequestInfo.intPermitID
            sqlParams(3) = New SqlParameter("@RefundAmount", SqlDbType.Money)
            sqlParams(3).Value = _RefundPermitPaymentRequestInfo.RefundAmount
            sqlParams(4) = New SqlParameter("@strNotes", SqlDbType.NText)
            ' An empty or missing note reaches the database as NULL rather than an empty string.
            ' IIf evaluates both branches and returns Object, which causes no harm here because
            ' neither branch can fail.
            sqlParams(4).Value = IIf(String.IsNullOrEmpty(_RefundPermitPaymentRequestInfo.strNotes), SqlTypes.SqlString.Null, _RefundPermitPaymentRequestInfo.strNotes)
            sqlParams(5) = New SqlParameter("@intNewStageID", SqlDbType.Int)
            sqlParams(5).Value = _RefundPermitPaymentRequestInfo.intStageId
            sqlParams(6) = New SqlParameter("@intReasonID", SqlDbType.Int)
            sqlParams(6).Value = _RefundPermitPaymentRequestInfo.intReasonId
            sqlParams(7) = New SqlParameter("@boolIsSaveStage", SqlDbType.Bit)
            sqlParams(7).Value = _RefundPermitPaymentRequestInfo.boolIsSaveStage
            sqlParams(8) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 10)
            sqlParams(8).Value = _RefundPermitPaymentRequestInfo.pstrStatus
            sqlParams(9) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 50)
            sqlParams(9).Value = _RefundPermitPaymentRequestInfo.pstrDescCol
            sqlParams(10) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
            sqlParams(10).Value = _RefundPermitPaymentRequestInfo.pintEventDescID
            sqlParams(11) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
            sqlParams(11).Value = _RefundPermitPaymentRequestInfo.pintEventTypeID
            sqlParams(12) = New SqlParameter("@IsBitPayment", SqlDbType.Bit)
            sqlParams(12).Value = _RefundPermitPaymentRequestInfo.IsBitPayment
            sqlParams(13) = New SqlParameter("@boolIsgPayment", SqlDbType.Bit)
            ' @boolIsgPayment is always sent as 0 from this method, whatever the request holds.
            sqlParams(13).Value = 0
            sqlParams(14) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            sqlParams(14).Value = _RefundPermitPaymentRequestInfo.nvLocaleID
            Try
                ' The procedure's scalar result is kept as text and becomes the message on
                ' success.
                Dim strResponse As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RefundPermit]", sqlParams)

                ' On success ErrorMessage holds the procedure's returned text, not an error, so
                ' callers read the outcome from it when ErrorCode is "000".
                RefundPaymentPermitResponseInfo.ErrorCode = "000"
                RefundPaymentPermitResponseInfo.ErrorMessage = strResponse

            Catch ex As SqlException
                ' The procedure signals known conflicts by raising an error whose whole message is
                ' a code. "001" and "100" map to fixed message names. A message with any other
                ' text, even a code with extra words around it, falls to Case Else and reports the
                ' server's error number and raw message. The same code can mean different things
                ' in different methods of this file.
                Select Case ex.Message
                    Case "001"
                        RefundPaymentPermitResponseInfo.ErrorCode = "001"
                        RefundPaymentPermitResponseInfo.ErrorMessage = "WSActionMovedToAnotherState"
                    Case "100"
                        RefundPaymentPermitResponseInfo.ErrorCode = "100"
                        RefundPaymentPermitResponseInfo.ErrorMessage = "WSPermitMovedToAnotherStage"
                    Case Else
                        RefundPaymentPermitResponseInfo.ErrorCode = ex.Number
                        RefundPaymentPermitResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                ' Failures that are not SQL errors, such as a failed conversion of a request value
                ' or of the returned result, report the catch-all code "111" with the exception
                ' text.
                RefundPaymentPermitResponseInfo.ErrorCode = "111"
                RefundPaymentPermitResponseInfo.ErrorMessage = ex.Message
            Finally
                ' Only clears this method's local reference to the array; the parameters are not
                ' used again after the call.
                sqlParams = Nothing
            End Try
        End Sub
#End Region
        
#Region "Reissue Permit"
        ''' <summary>
        ''' Runs GTKT_SP_ReissuePermit with the reissue date, vehicle details, auto-renew flag and
        ''' stage and event values from the reissue request. It reports through
        ''' _ReissuePermitResponseInfo, with the procedure's returned text as the success message.
        ''' </summary>
        Public Sub ReissuePermit()
            Dim sqlParams(16) As SqlParameter

            sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParams(0).Value = _ReissuePermitRequestInfo.intAttendantID
            sqlParams(1) = New SqlParameter("@intPermitID", SqlDbType.Int)
            sqlParams(1).Value = _ReissuePermitRequestInfo.intPermitID
            sqlParams(2) = New SqlParameter("@dtReissueDate", SqlDbType.DateTime)
            sqlParams(2).Value = _ReissuePermitRequestInfo.dtReissueDate
            sqlParams(3) = New SqlParameter("@strNotes", SqlDbType.NText)
            sqlParams(3).Value = IIf(String.IsNullOrEmpty(_ReissuePermitRequestInfo.strNotes), SqlTypes.SqlString.Null, _ReissuePermitRequestInfo.strNotes)
            sqlParams(4) = New SqlParameter("@strVehicleDetails", SqlDbType.NVarChar)
            sqlParams(4).Value = _ReissuePermitRequestInfo.strVehicleDetails
            sqlParams(5) = New SqlParameter("@intNoOfVehiclesAdded", SqlDbType.Int)
            sqlParams(5).Value = _ReissuePermitRequestInfo.intNoOfVehiclesAdded
            sqlParams(6) = New SqlParameter("@IsAutoRenew", SqlDbType.Bit)
            sqlParams(6).Value = _ReissuePermitRequestInfo.IsAutoRenew
            sqlParams(7) = New SqlParameter("@intNewStageID", SqlDbType.Int)
            sqlParams(7).Value = _ReissuePermitRequestInfo.intNewStageID
            sqlParams(8) = New SqlParameter("@intReasonID", SqlDbType.Int)
            sqlParams(8).Value = _ReissuePermitRequestInfo.intReasonID
            sqlParams(9) = New SqlParameter("@boolIsSaveStage", SqlDbType.Bit)
            sqlParams(9).Value = _ReissuePermitRequestInfo.boolIsSaveStage
            sqlParams(10) = New SqlParameter("@pstrStatus", SqlDbType.NVarChar, 10)
            ' The request's nvStatus and nvDesc feed @pstrStatus and @pstrDescCol. Here
            ' @pstrDescCol is sized at 100 characters, where the refund call uses 50, and longer
            ' text is cut to the parameter size.
            sqlParams(10).Value = _ReissuePermitRequestInfo.nvStatus
            sqlParams(11) = New SqlParameter("@pstrDescCol", SqlDbType.NVarChar, 100)
            sqlParams(11).Value = _ReissuePermitRequestInfo.nvDesc
            sqlParams(12) = New SqlParameter("@pintEventTypeID", SqlDbType.Int)
            sqlParams(12).Value = _ReissuePermitRequestInfo.intEventTypeID
            sqlParams(13) = New SqlParameter("@pintEventDescID", SqlDbType.Int)
            sqlParams(13).Value = _ReissuePermitRequestInfo.intEventDescID
            sqlParams(14) = New SqlParameter("@nvLocaleID", SqlDbType.NVarChar, 10)
            sqlParams(14).Value = _ReissuePermitRequestInfo.nvLocaleID
            sqlParams(15) = New SqlParameter("@intOperationID", SqlDbType.Int)
            ' @intOperationID is passed straight from the request; this method does not derive an
            ' operation the way the refund method does.
            sqlParams(15).Value = _ReissuePermitRequestInfo.intOperationID
            Try
                Dim strResponse As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReissuePermit]", sqlParams)
                _ReissuePermitResponseInfo.ErrorCode = "000"
                _ReissuePermitResponseInfo.ErrorMessage = strResponse
            Catch ex As SqlException
                ' Here "001" means another user renewed the permit and "002" means the action
                ' moved to another state. In the refund method "001" carries that second meaning;
                ' "100" means the same in both.
                Select Case ex.Message
                    Case "001"
                        _ReissuePermitResponseInfo.ErrorCode = "001"
                        _ReissuePermitResponseInfo.ErrorMessage = "PermitRenewedByOtherUser"
                    Case "002"
                        _ReissuePermitResponseInfo.ErrorCode = "002"
                        _ReissuePermitResponseInfo.ErrorMessage = "WSActionMovedToAnotherState"
                    Case "100"
                        _ReissuePermitResponseInfo.ErrorCode = "100"
                        _ReissuePermitResponseInfo.ErrorMessage = "WSPermitMovedToAnotherStage"
                    Case Else
                        _ReissuePermitResponseInfo.ErrorCode = ex.Number
                        _ReissuePermitResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                _ReissuePermitResponseInfo.ErrorCode = "111"
                _ReissuePermitResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParams = Nothing
            End Try
        End Sub
#End Region
        
#Region "EditViewScratchCardPermit"

        ''' <summary>
        ''' Saves the contact details and notes of a scratch card sale through
        ''' GTKT_SP_ScarchCardPermitEdit. Each contact field that is empty or missing is sent as
        ''' NULL, so blank form fields are stored as NULL rather than as empty text.
        ''' </summary>
        Public Sub EditViewScratchCardPermit()
            Dim sqlParams(12) As SqlParameter
            sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParams(0).Value = _EditViewScratchCardPermitRequestInfo.intAttendantID
            sqlParams(1) = New SqlParameter("@intScratchCardSaleID", SqlDbType.Int)
            sqlParams(1).Value = _EditViewScratchCardPermitRequestInfo.intScratchCardSaleID
            sqlParams(2) = New SqlParameter("@strContactName", SqlDbType.NVarChar, 100)
            ' All contact parameters share a size of 100 characters, so a longer value is cut to
            ' that length by the parameter.
            sqlParams(2).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactName), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactName)
            sqlParams(3) = New SqlParameter("@strContactAddr1", SqlDbType.NVarChar, 100)
            sqlParams(3).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactAddr1), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactAddr1)
            sqlParams(4) = New SqlParameter("@strContactAddr2", SqlDbType.NVarChar, 100)
            sqlParams(4).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactAddr2), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactAddr2)
            sqlParams(5) = New SqlParameter("@strContactAddr3", SqlDbType.NVarChar, 100)
            sqlParams(5).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactAddr3), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactAddr3)
            sqlParams(6) = New SqlParameter("@strContactAddr4", SqlDbType.NVarChar, 100)
            sqlParams(6).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactAddr4), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactAddr4)
            sqlParams(7) = New SqlParameter("@strContactAddr5", SqlDbType.NVarChar, 100)
            sqlParams(7).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactAddr5), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactAddr5)
            sqlParams(8) = New SqlParameter("@strContactPostCode", SqlDbType.NVarChar, 100)
            sqlParams(8).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactPostCode), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactPostCode)
            sqlParams(9) = New SqlParameter("@strContactCountry", SqlDbType.NVarChar, 100)
            sqlParams(9).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactCountry), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactCountry)
            sqlParams(10) = New SqlParameter("@strContactPhone", SqlDbType.NVarChar, 100)
            sqlParams(10).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strContactPhone), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strContactPhone)
            sqlParams(11) = New SqlParameter("@strNotes", SqlDbType.NText)
            sqlParams(11).Value = IIf(String.IsNullOrEmpty(_EditViewScratchCardPermitRequestInfo.strNotes), SqlTypes.SqlString.Null, _EditViewScratchCardPermitRequestInfo.strNotes)
            sqlParams(12) = New SqlParameter("@intContactDetails", SqlDbType.Int)
            sqlParams(12).Value = _EditViewScratchCardPermitRequestInfo.intContactDetails
            Try
                ' The returned value is discarded. Only whether the call throws decides the
                ' response, and success always reports the fixed message below.
                SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ScarchCardPermitEdit]", sqlParams)
                _EditViewScratchCardPermitResponseInfo.ErrorCode = "000"
                _EditViewScratchCardPermitResponseInfo.ErrorMessage = "Scratch Card Permit Updated Successfully."
            Catch ex As SqlException
                Dim str As String = ex.Message
                ' This method maps no codes: every database error reports its server error number
                ' and raw message.
                _EditViewScratchCardPermitResponseInfo.ErrorCode = ex.Number
                _EditViewScratchCardPermitResponseInfo.ErrorMessage = ex.Message
            Catch ex As Exception
                _EditViewScratchCardPermitResponseInfo.ErrorCode = "111"
                _EditViewScratchCardPermitResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParams = Nothing
            End Try

        End Sub
#End Region
        
#Region "Collect Permit Scratch Card Books"

        ''' <summary>
        ''' Records the return of books from a scratch card sale through
        ''' GTKT_SP_ReturnScratchCardBooks. It sends the number of books, their identifiers, a
        ''' refund amount and a payment flag, and stores the outcome in
        ''' _ReturnScratchCardBooksResponseInfo.
        ''' </summary>
        Public Sub ReturnScratchCardBooks()

            Dim sqlParams(12) As SqlParameter

            sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParams(0).Value = _ReturnScratchCardBooksRequestInfo.intAttendantID

            sqlParams(1) = New SqlParameter("@intScratchCardSaleID", SqlDbType.Int)
            sqlParams(1).Value = _ReturnScratchCardBooksRequestInfo.intScratchCardSaleID

            sqlParams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            ' Unlike the notes parameters in the methods above, strNotes is passed as given, with
            ' no conversion from empty to NULL.
            sqlParams(2).Value = _ReturnScratchCardBooksRequestInfo.strNotes

            sqlParams(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' A reason ID of 0 stands for no reason and is sent as NULL: 0 becomes DBNull, while 7
            ' is sent as 7.
            sqlParams(3).Value = IIf(_ReturnScratchCardBooksRequestInfo.intReasonID = 0, Convert.DBNull, _ReturnScratchCardBooksRequestInfo.intReasonID)

            sqlParams(4) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
            sqlParams(4).Value = _ReturnScratchCardBooksRequestInfo.nvStatus

            sqlParams(5) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
            sqlParams(5).Value = _ReturnScratchCardBooksRequestInfo.nvDesc

            sqlParams(6) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
            sqlParams(6).Value = _ReturnScratchCardBooksRequestInfo.intEventTypeID

            sqlParams(7) = New SqlParameter("@intEventDescID", SqlDbType.Int)
            sqlParams(7).Value = _ReturnScratchCardBooksRequestInfo.intEventDescID

            sqlParams(8) = New SqlParameter("@intStageId", SqlDbType.Int)
            sqlParams(8).Value = _ReturnScratchCardBooksRequestInfo.intStageId

            sqlParams(9) = New SqlParameter("@intNoOfBooksReturned", SqlDbType.Int)
            sqlParams(9).Value = _ReturnScratchCardBooksRequestInfo.intNoOfBooksReturned

            ' nvCollectBooksID carries all the chosen book identifiers in one string, and the
            ' parameter size caps it at 2000 characters.
            sqlParams(10) = New SqlParameter("@nvCollectBooksID", SqlDbType.NVarChar, 2000)
            sqlParams(10).Value = _ReturnScratchCardBooksRequestInfo.nvCollectBooksID

            ' The refund amount is sent as money exactly as the request holds it; this method does
            ' not switch operations on a zero amount the way RefundPermitPayment does.
            sqlParams(11) = New SqlParameter("@monRefundAmount", SqlDbType.Money)
            sqlParams(11).Value = _ReturnScratchCardBooksRequestInfo.monRefundAmount

            sqlParams(12) = New SqlParameter("@bitPayment", SqlDbType.Bit)
            sqlParams(12).Value = _ReturnScratchCardBooksRequestInfo.bitPayment

            Try
                Dim strResponse As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_ReturnScratchCardBooks]", sqlParams)
                _ReturnScratchCardBooksResponseInfo.ErrorCode = "000"
                _ReturnScratchCardBooksResponseInfo.ErrorMessage = strResponse
            Catch ex As SqlException
                ' Only "001" is mapped here, and it goes straight to a full user-facing sentence
                ' rather than a message name. Any other database error keeps its number and raw
                ' text.
                Select Case ex.Message
                    Case "001"
                        _ReturnScratchCardBooksResponseInfo.ErrorCode = "001"
                        _ReturnScratchCardBooksResponseInfo.ErrorMessage = "This action is not now permitted on this permit as another user has moved it into a state where this action is not permitted. Please check the ticket history to determine what action has been taken."
                    Case Else
                        _ReturnScratchCardBooksResponseInfo.ErrorCode = ex.Number
                        _ReturnScratchCardBooksResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                _ReturnScratchCardBooksResponseInfo.ErrorCode = "111"
                _ReturnScratchCardBooksResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParams = Nothing
            End Try
        End Sub
#End Region
    
#Region "Revoke Permit Scratch Card Books"

        ''' <summary>
        ''' Revokes books from a scratch card sale through GTKT_SP_RevokePermitScratchCardBooks. It
        ''' sends the same parameters as ReturnScratchCardBooks except the refund amount, so the
        ''' array has slots 0 to 11.
        ''' </summary>
        Public Sub RevokePermitScratchCardBooks()
            Dim sqlParams(11) As SqlParameter

            sqlParams(0) = New SqlParameter("@intAttendantID", SqlDbType.Int)
            sqlParams(0).Value = _RevokePermitScratchCardBooksRequestInfo.intAttendantID

            sqlParams(1) = New SqlParameter("@intScratchCardSaleID", SqlDbType.Int)
            sqlParams(1).Value = _RevokePermitScratchCardBooksRequestInfo.intScratchCardSaleID

            sqlParams(2) = New SqlParameter("@strNotes", SqlDbType.NText)
            sqlParams(2).Value = _RevokePermitScratchCardBooksRequestInfo.strNotes

            sqlParams(3) = New SqlParameter("@intReasonID", SqlDbType.Int)
            ' As in the return method, a reason ID of 0 is sent as NULL and any other value is
            ' sent unchanged.
            sqlParams(3).Value = IIf(_RevokePermitScratchCardBooksRequestInfo.intReasonID = 0, Convert.DBNull, _RevokePermitScratchCardBooksRequestInfo.intReasonID)

            sqlParams(4) = New SqlParameter("@nvStatus", SqlDbType.NVarChar, 20)
            sqlParams(4).Value = _RevokePermitScratchCardBooksRequestInfo.nvStatus

            sqlParams(5) = New SqlParameter("@nvDesc", SqlDbType.NVarChar, 1000)
            sqlParams(5).Value = _RevokePermitScratchCardBooksRequestInfo.nvDesc

            sqlParams(6) = New SqlParameter("@intEventTypeID", SqlDbType.Int)
            sqlParams(6).Value = _RevokePermitScratchCardBooksRequestInfo.intEventTypeID

            sqlParams(7) = New SqlParameter("@intEventDescID", SqlDbType.Int)
            sqlParams(7).Value = _RevokePermitScratchCardBooksRequestInfo.intEventDescID

            sqlParams(8) = New SqlParameter("@intStageId", SqlDbType.Int)
            sqlParams(8).Value = _RevokePermitScratchCardBooksRequestInfo.intStageId

            sqlParams(9) = New SqlParameter("@intNoOfBooksReturned", SqlDbType.Int)
            sqlParams(9).Value = _RevokePermitScratchCardBooksRequestInfo.intNoOfBooksReturned

            sqlParams(10) = New SqlParameter("@nvCollectBooksID", SqlDbType.NVarChar, 2000)
            sqlParams(10).Value = _RevokePermitScratchCardBooksRequestInfo.nvCollectBooksID

            sqlParams(11) = New SqlParameter("@bitPayment", SqlDbType.Bit)
            sqlParams(11).Value = _RevokePermitScratchCardBooksRequestInfo.bitPayment
            Try
                Dim strResponse As String = SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_RevokePermitScratchCardBooks]", sqlParams)
                _RevokePermitScratchCardBooksResponseInfo.ErrorCode = "000"
                _RevokePermitScratchCardBooksResponseInfo.ErrorMessage = strResponse
            Catch ex As SqlException
                ' Here "001" means another user already revoked these permits while this action
                ' was being set up, and the reported text says the operation was stopped.
                Select Case ex.Message
                    Case "001"
                        _RevokePermitScratchCardBooksResponseInfo.ErrorCode = "001"
                        _RevokePermitScratchCardBooksResponseInfo.ErrorMessage = "These scratch card permits have been revoked by another user, while you were setting up the action. This operation has been stopped."
                    Case Else
                        _RevokePermitScratchCardBooksResponseInfo.ErrorCode = ex.Number
                        _RevokePermitScratchCardBooksResponseInfo.ErrorMessage = ex.Message
                End Select
            Catch ex As Exception
                _RevokePermitScratchCardBooksResponseInfo.ErrorCode = "111"
                _RevokePermitScratchCardBooksResponseInfo.ErrorMessage = ex.Message
            Finally
                sqlParams = Nothing
            End Try
        End Sub
#End Region


        ' Use to demonstrate simple authorisation request.
        Private Function sampleQuickAuth(ByVal reqInfo As payPermitRequestInfo) As TransactionResponse
            ' Builds the card with an MMYY expiry. A one-character month gets a leading zero, so
            ' "7" becomes "07", while "11" stays as it is. The year keeps everything after its
            ' first two characters, so a four-digit year keeps its last two digits and "7" with a
            ' four-digit year ending in 30 gives "0730".
            Dim card As CreditCard = New CreditCard(reqInfo.nvCardType, reqInfo.nvCardNumber, IIf(reqInfo.nvCardExpiryMonth.Length = 2, reqInfo.nvCardExpiryMonth, "0" + reqInfo.nvCardExpiryMonth) & reqInfo.nvCardExpiryYear.ToString.Substring(2), reqInfo.nvPayeeName, reqInfo.nvCardSecurityNumber, 1)

            ' The order ID joins a 14-digit local timestamp, the permit ID and the fixed suffix
            ' "-01". For permit 4521 it reads as the timestamp followed by "-4521-01".
            Dim orderId As String = DateTime.Now.ToString("yyyyMMddHHmmss") & "-" & reqInfo.intPermitID & "-01"
            ' The request is built from the merchant ID, the three passwords and the gateway URL
            ' held in this class's fields, and the currency code and smallest unit come from
            ' fields too.
            Dim req As TransactionRequest = New TransactionRequest(_nvMerchantID, _nvnormalPassword, _nvrebatePassword, _nvrefundPassword, _nvPaymentServerUrl)
            ' Convert.ToUInt32 rounds any fractional total to the nearest whole number, with
            ' halves going to even: 12.5 becomes 12 and 13.5 becomes 14. A negative total throws
            ' OverflowException. The gateway receives the amount in the currency's smallest unit.
            Dim resp As TransactionResponse = req.Authorize("internet", orderId, _nvCurrencyCode, Convert.ToUInt32(reqInfo.monPermitTotal * _intSmallestUnit), card)

            ' The gateway response is returned unchanged. Unlike the public methods here, nothing
            ' is caught, so a bad card value or a negative total reaches the caller as an
            ' exception. With a smallest unit of 100, a total of 25.50 is sent as 2550.
            Return resp
        End Function
    End Class
End Namespace
