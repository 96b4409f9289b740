Imports System.IO
Imports torriZa

''' <summary>Payments, charges, refunds, the suspense account and the external (CPMS/ADP, web) payment services.</summary>
Public Class PaymentsTests

    ' Stages seeded by db/60_payments.sql: tickets 600 -> 601 -> 602 (finish); permits 610 -> 611 -> 612 (finish).
    Private Shared Function NewTicket(ByVal stage As Integer, ByVal balance As Decimal, Optional ByRef number As String = Nothing) As Long
        ' Each call builds a fresh number from "PY" and the first 12 hex digits of a new GUID, so
        ' tickets from different tests never share a number. The ByRef parameter hands that number
        ' back for the services that look a ticket up by number rather than by id.
        number = "PY" & Guid.NewGuid().ToString("N").Substring(0, 12)
        ' The balance value fills both mon_Amount and mon_Balance, so a new ticket owes its full
        ' charge. The registration and issue time are the same for every ticket, and the
        ' validation and IssuedDate assertions below compare against them.
        Return Db.Insert("INSERT INTO tbl_Ticket (nv_PCNNumber, nv_VRM, int_OrganisationID, int_StageID, mon_Amount, mon_Balance, dt_Issued) " &
            "VALUES (@p0, 'PY12ABC', 1, @p1, @p2, @p2, '2024-03-01 10:00:00')", number, stage, balance)
    End Function

    ''' <summary>
    ''' Every permit gets the same number, 'PYP', so tests find permits only by the returned id. As
    ''' with tickets, the amount and the balance start equal.
    ''' </summary>
    Private Shared Function NewPermit(ByVal stage As Integer, ByVal balance As Decimal) As Long
        Return Db.Insert("INSERT INTO tbl_Permit (nv_PermitNumber, int_OrganisationID, int_StageID, mon_Amount, mon_Balance) VALUES ('PYP', 1, @p0, @p1, @p1)", stage, balance)
    End Function

    ''' <summary>
    ''' Permit payments go to tbl_PermitPayment and everything else to tbl_Payment. In both cases
    ''' the new id is read back as the previous value of seq_PaymentID inside the same command. The
    ''' receipt may stay Nothing, and the payment date is the database's current time.
    ''' </summary>
    Private Shared Function NewPayment(ByVal type As String, ByVal id As Long, ByVal amount As Decimal, Optional ByVal receipt As String = Nothing) As Long
        Return CLng(Db.Scalar("INSERT INTO " & If(type = "Permit", "tbl_PermitPayment", "tbl_Payment") & " (nv_ObjectType, int_ObjectID, mon_Amount, nv_ReceiptNumber, dt_PaymentDate) VALUES (@p0, @p1, @p2, @p3, NOW()); SELECT PREVIOUS VALUE FOR seq_PaymentID", type, id, amount, receipt))
    End Function

    ''' <summary>
    ''' Only the amount varies; the organisation and payment type are fixed at 1. The returned id is
    ''' what the suspense tests pass as intSuspenseID.
    ''' </summary>
    Private Shared Function NewSuspense(ByVal amount As Decimal) As Long
        Return Db.Insert("INSERT INTO tbl_SuspenseAccount (int_OrganisationID, mon_Amount, int_PaymentTypeID) VALUES (1, @p0, 1)", amount)
    End Function

    ''' <summary>
    ''' The table and key column are built from the type, so the type must be spelled exactly
    ''' "Ticket" or "Permit". For example, "Permit" reads mon_Balance from tbl_Permit by
    ''' int_PermitID.
    ''' </summary>
    Private Shared Function Balance(ByVal type As String, ByVal id As Long) As Decimal
        Return CDec(Db.Scalar("SELECT mon_Balance FROM tbl_" & type & " WHERE int_" & type & "ID = @p0", id))
    End Function

    ''' <summary>
    ''' Built the same way as Balance, so the same spelling rule applies to the type.
    ''' </summary>
    Private Shared Function Stage(ByVal type As String, ByVal id As Long) As Integer
        Return CInt(Db.Scalar("SELECT int_StageID FROM tbl_" & type & " WHERE int_" & type & "ID = @p0", id))
    End Function

    ''' <summary>
    ''' Counts every event on the object. Tests compare it with 1 or with an earlier count to show
    ''' that a refused call wrote no event.
    ''' </summary>
    Private Shared Function Events(ByVal type As String, ByVal id As Long) As Integer
        Return CInt(Db.Scalar("SELECT COUNT(*) FROM tbl_Event WHERE nv_ObjectType = @p0 AND int_ObjectID = @p1", type, id))
    End Function

    ''' <summary>
    ''' Rows with bit_Undone set are left out, so an undone payment no longer counts. The table is
    ''' chosen as in NewPayment.
    ''' </summary>
    Private Shared Function Payments(ByVal type As String, ByVal id As Long) As Integer
        Return CInt(Db.Scalar("SELECT COUNT(*) FROM " & If(type = "Permit", "tbl_PermitPayment", "tbl_Payment") & " WHERE nv_ObjectType = @p0 AND int_ObjectID = @p1 AND bit_Undone = 0", type, id))
    End Function

    ''' <summary>
    ''' The stage and seen arguments are what the caller believes the ticket's stage and outstanding
    ''' balance to be. The service checks both against the stored row and answers 001 or 002 on a
    ''' mismatch. nextStage defaults to 601, the first step of the ticket path in the seed comment,
    ''' and card switches the payment to type 2.
    ''' </summary>
    Private Shared Function Pay(ByVal ticket As Long, ByVal stage As Integer, ByVal amount As Decimal, ByVal seen As Decimal, Optional ByVal nextStage As Integer = 601,
                                Optional ByVal card As Boolean = False) As payPCNResponseInfo
        ' The receipt number is "R-" plus the ticket id, so the cash test can find its payment row
        ' by receipt.
        Dim request As New payPCNRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .dtEventDateTime = Now, .dtPaymentDate = Now,
            .ntxtEventNotes = "Paid at the counter", .intStageID = stage, .intPaymentTypeID = If(card, 2, 1), .monPaymentTotal = amount,
            .monBalanceOutstanding = seen, .nvReceiptNumber = "R-" & ticket, .nvStatus = "Open", .nvDesc = "Pay PCN", .bitPayment = True,
            .intNextStage = nextStage, .bitSaveStage = True, .intEventTypeID = 8, .intEventDescID = 1, .nvLocaleID = "en-GB"}
        ' Card details are added only on the card path. Cash requests leave every card field
        ' unset.
        If card Then
            request.intCardTypeID = 1 : request.nvCardNumber = "4111111111111111" : request.nvCardExpiryMonth = "12"
            request.nvCardExpiryYear = "2030" : request.nvCardSecurityNumber = "123" : request.nvPayeeName = "Pat Payer"
        End If
        ' The web method is called by its type and name, and the untyped result becomes the
        ' function's response type.
        Return Soap.Call(GetType(PayPCN), "payPCN", request)
    End Function

    ''' <summary>
    ''' 70 paid against a balance of 70 leaves 0, and the default next stage moves the ticket from
    ''' 600 to 601.
    ''' </summary>
    <Fact>
    Public Sub PayPcnRecordsACashPaymentAndMovesTheTicket()
        Dim ticket = NewTicket(600, 70D)
        Dim response = Pay(ticket, 600, 70D, 70D)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("PCN payment recorded successfully", response.ErrorMessage)
        Assert.Equal(0D, Balance("Ticket", ticket))
        Assert.Equal(601, Stage("Ticket", ticket))
        Assert.Equal("R-" & ticket, Db.Scalar("SELECT nv_ReceiptNumber FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket))
    End Sub

    ''' <summary>
    ''' The feed returns payments whose id is greater than the one given, up to the count asked for.
    ''' Ticket and permit payments appear in the same sequence, and sourceType tells them apart.
    ''' </summary>
    <Fact>
    Public Sub TheParkingFeedReadsTicketAndPermitPaymentsAfterTheOneGiven()
        Dim ticket = NewTicket(600, 70D)
        ' A location is set so the feed can report the location's name. The assertion expects
        ' location 1 to be named "High Street".
        Db.Scalar("UPDATE tbl_Ticket SET int_LocationID = 1 WHERE int_TicketID = @p0", ticket)
        Assert.Equal("000", Pay(ticket, 600, 70D, 70D).ErrorCode)
        ' The permit payment goes through the permit service along the permit path, from 610 to
        ' 611.
        Dim request = PermitsTests.CashPayment(NewPermit(610, 40D), 610, 40D)
        request.intNextStage = 611
        Assert.Equal("000", CType(Soap.Call(GetType(PayPermit), "payPermit", request), payPermitResponseInfo).ErrorCode)
        ' The ticket payment's id becomes the anchor for the feed calls below.
        Dim first = CLng(Db.Scalar("SELECT int_PaymentID FROM tbl_Payment WHERE int_ObjectID = @p0", ticket))
        ' Asking from first - 1 makes the ticket payment the earliest event returned. The limit of
        ' 5 leaves room, yet only two events come back.
        Dim events As ParkingEvent() = Soap.Call(GetType(PSService), "GetParkingEvents", CULng(first - 1), 5)
        Assert.Equal(2, events.Length)
        Assert.Equal(CULng(first), events(0).eventId)
        Assert.Equal(PaymentTypes.Cash, events(0).paymentType)
        Assert.Equal(70D, events(0).paymentAmount)
        Assert.Equal("High Street", events(0).location)
        Assert.Equal(0, events(0).sourceType)
        Assert.Equal(40D, events(1).paymentAmount)
        Assert.Equal(1, events(1).sourceType)
        ' With a limit of 1, only the ticket payment is returned.
        Assert.Equal(1, CType(Soap.Call(GetType(PSService), "GetParkingEvents", CULng(first - 1), 1), ParkingEvent()).Length)
        ' Starting at first itself excludes that payment, so the permit payment comes back first,
        ' which shows the lower bound is exclusive.
        Assert.Equal(events(1).eventId, CType(Soap.Call(GetType(PSService), "GetParkingEvents", CULng(first), 5), ParkingEvent())(0).eventId)
    End Sub

    ''' <summary>
    ''' The gateway approves only while a marker file exists in the temp directory. Without it the
    ''' card payment is refused and nothing changes.
    ''' </summary>
    <Fact>
    Public Sub CardPaymentsAreDeclinedUnlessTheGatewayApproves()
        Dim ticket = NewTicket(600, 50D)
        ' No marker file exists yet, so the payment comes back as 101 DECLINED, with no payment
        ' row and the balance still 50.
        Dim declined = Pay(ticket, 600, 50D, 50D, card:=True)
        Assert.Equal("101", declined.ErrorCode)
        Assert.Equal("DECLINED", declined.ErrorMessage)
        Assert.Equal(0, Payments("Ticket", ticket))
        Assert.Equal(50D, Balance("Ticket", ticket))

        ' An empty file with this name is enough to make the gateway approve. The file is not
        ' removed afterwards, so later card payments made in the same temp directory are approved
        ' as well.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "torriZa-gateway-approve"), "")
        Dim approved = Pay(ticket, 600, 50D, 50D, card:=True)
        Assert.Equal("000", approved.ErrorCode)
        Assert.Equal(0D, Balance("Ticket", ticket))
        Assert.NotNull(Db.Scalar("SELECT nv_AuthCode FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket))
        ' The transaction reference ends in "-", the ticket id and "-00".
        Assert.EndsWith("-" & ticket & "-00", CStr(Db.Scalar("SELECT nv_TRef FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket)))
        ' Only the last four digits of the card number are kept on the payment row.
        Assert.Equal("1111", Db.Scalar("SELECT nv_CardNumber FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket))
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: stage first, then the seen balance, then whether the next
    ''' stage is allowed. No failed call records a payment.
    ''' </summary>
    <Fact>
    Public Sub PayPcnChecksTheStageTheBalanceAndTheNextStage()
        Dim ticket = NewTicket(600, 70D)
        ' The caller claims stage 601 while the ticket is at 600, so the call returns 001.
        Dim moved = Pay(ticket, 601, 70D, 70D)
        Assert.Equal("001", moved.ErrorCode)
        Assert.StartsWith("This PVT has been moved to another state", moved.ErrorMessage)
        ' The stage matches, but the caller saw 60 while 70 is stored, so the call returns 002.
        Dim changed = Pay(ticket, 600, 70D, 60D)
        Assert.Equal("002", changed.ErrorCode)
        Assert.StartsWith("The outstanding balance for this PVT has changed", changed.ErrorMessage)
        ' The path goes 600 to 601 to 602, so jumping straight from 600 to 602 is refused with
        ' 100.
        Dim notAllowed = Pay(ticket, 600, 70D, 70D, nextStage:=602)
        Assert.Equal("100", notAllowed.ErrorCode)
        Assert.Equal(0, Payments("Ticket", ticket))
    End Sub

    ''' <summary>
    ''' Every reversal is for 30. The display strings are only passed through, while seen is
    ''' compared with the stored balance.
    ''' </summary>
    Private Shared Function UnPay(ByVal ticket As Long, ByVal stage As Integer, ByVal seen As Decimal) As unPayPCNResponseInfo
        Return Soap.Call(GetType(WS.UnpayPCN), "unPayPCN", New unPayPCNRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1,
            .dtEventDateTime = Now, .ntxtEventNotes = "Cheque bounced", .intStageID = stage, .monPaymentTotal = 30D, .monBalanceOutstanding = seen,
            .monPaymentTotalDisplay = "30.00", .monAmountOwedDisplay = "0.00", .monAmountPaidToDateDisplay = "30.00", .nvLocaleID = "en-GB"})
    End Function

    ''' <summary>
    ''' Ticket at 601 with balance 0: undoing 30 brings the balance to 30 and writes a payment row
    ''' of -30.
    ''' </summary>
    <Fact>
    Public Sub UnPayPcnReversesAPaymentUnlessTheTicketMovedOrItsBalanceChanged()
        Dim ticket = NewTicket(601, 0D)
        Dim response = UnPay(ticket, 601, 0D)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(30D, Balance("Ticket", ticket))
        Assert.Equal(-30D, CDec(Db.Scalar("SELECT mon_Amount FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket)))
        ' The stored balance is now 30, so a caller who still saw 0 is refused, with a message key
        ' rather than text.
        Assert.Equal("OutstandingbalanceChanged", UnPay(ticket, 601, 0D).ErrorMessage)
        ' 602 is the finish stage of the ticket path, so any reversal there is refused with 001.
        Dim closed = UnPay(NewTicket(602, 0D), 602, 0D)
        Assert.Equal("001", closed.ErrorCode)
        Assert.Equal("WSFinishStateMovedState", closed.ErrorMessage)
    End Sub

    ''' <summary>
    ''' The adjustment of -15 and the additional amount of +5 net to -10, so a balance of 70 becomes
    ''' 60.
    ''' </summary>
    Private Shared Function Adjust(ByVal ticket As Long, ByVal stage As Integer, ByVal nextStage As Integer) As AdjustBalanceResponseInfo
        Return Soap.Call(GetType(AdjustBalance), "AdjustBalance", New AdjustBalanceRequestInfo With {.intTicketID = CInt(ticket), .intAttendantId = 1,
            .dtEventDateTime = Now, .intStageID = stage, .monAdjustAmount = -15D, .monAdditionalAmount = 5D, .strNotes = "Discount",
            .nvStatus = "Open", .nvDesc = "Adjust balance", .intEventTypeID = 3, .intEventDescID = 58, .intNextStageID = nextStage,
            .bitSaveStageID = True, .nvLocaleID = "en-GB"})
    End Function

    ''' <summary>
    ''' Once the ticket has moved, a second call that still names stage 600 is refused with 001. A
    ''' move backwards from 601 to 600 passes the stage check but is refused with 100.
    ''' </summary>
    <Fact>
    Public Sub AdjustBalanceChangesTheBalanceAndMovesTheTicket()
        Dim ticket = NewTicket(600, 70D)
        Dim response = Adjust(ticket, 600, 601)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Balance adjusted successfully", response.ErrorMessage)
        Assert.Equal(60D, Balance("Ticket", ticket))
        Assert.Equal(601, Stage("Ticket", ticket))
        ' The first call moved the ticket to 601, so naming stage 600 again fails the stage check.
        Assert.Equal("001", Adjust(ticket, 600, 601).ErrorCode)
        ' The stage is right this time, but moving from 601 back to 600 is not an allowed step.
        Dim notAllowed = Adjust(ticket, 601, 600)
        Assert.Equal("100", notAllowed.ErrorCode)
        Assert.Equal("ActionNotPermitted", notAllowed.ErrorMessage)
    End Sub

    ''' <summary>
    ''' monNewBalance sets the balance directly; the percentage is carried along. For example, 70 at
    ''' 50% gives 35, and 35 is what is stored.
    ''' </summary>
    <Fact>
    Public Sub FixedAdjustedChargesSetTheBalanceOfTicketsAndPermits()
        Dim ticket = NewTicket(600, 70D)
        Dim onTicket As AddFixedAdjustChargeTicketResponseInfo = Soap.Call(GetType(AddFixedAdjustChargeTicket), "AddFixedAdjustChargeTicket",
            New AddFixedAdjustChargeTicketRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = 600,
            .monNewBalance = 35D, .floatAdjustPercent = 50, .intEventType = 3, .intEventDesc = 1, .nvStatus = "Open"})
        Assert.Equal("000", onTicket.ErrorCode)
        Assert.Equal(35D, Balance("Ticket", ticket))
        ' The request names stage 601 while the ticket is still at 600, so it is refused before
        ' any balance is written.
        Dim moved As AddFixedAdjustChargeTicketResponseInfo = Soap.Call(GetType(AddFixedAdjustChargeTicket), "AddFixedAdjustChargeTicket",
            New AddFixedAdjustChargeTicketRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = 601, .monNewBalance = 1D})
        Assert.Equal("001", moved.ErrorCode)
        Assert.Equal("ActionNotPermitted", moved.ErrorMessage)

        ' The same call for permits: 40 at 25% off gives the new balance of 30.
        Dim permit = NewPermit(610, 40D)
        Dim onPermit As AddFixedAdjustChargePermitResponseInfo = Soap.Call(GetType(AddFixedAdjustChargePermit), "AddFixedAdjustChargePermit",
            New AddFixedAdjustChargePermitRequestInfo With {.intPermitID = CInt(permit), .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = 610,
            .monNewBalance = 30D, .floatAdjustPercent = 25, .intEventType = 3, .intEventDesc = 1, .nvStatus = "Open"})
        Assert.Equal("000", onPermit.ErrorCode)
        Assert.Equal(30D, Balance("Permit", permit))
        ' Naming stage 611 while the permit is at 610 returns this message key, spelled exactly as
        ' the assertion expects.
        Dim movedPermit As AddFixedAdjustChargePermitResponseInfo = Soap.Call(GetType(AddFixedAdjustChargePermit), "AddFixedAdjustChargePermit",
            New AddFixedAdjustChargePermitRequestInfo With {.intPermitID = CInt(permit), .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = 611})
        Assert.Equal("WSAddFixedAdjuctChargePermit", movedPermit.ErrorMessage)
    End Sub

    ''' <summary>
    ''' An unassigned payment goes into the suspense account, with an event that points back at the
    ''' new suspense row, and is then removed once.
    ''' </summary>
    <Fact>
    Public Sub PaymentsGoIntoAndOutOfTheSuspenseAccount()
        Dim added As AddPaymentToSuspenseResponseInfo = Soap.Call(GetType(AddPaymentToSuspense), "AddPaymentToSuspense", New AddPaymentToSuspenseRequestInfo With {
            .intAttendantID = 1, .intOrganisationID = 1, .dtDateOfPayment = Now, .dtEventDateTime = Now, .monPaymentAmount = 25, .intPaymentTypeID = 1,
            .nvReceiptNumber = "SUS-1", .strNotes = "Unknown payer", .strReg = "XY12ZZZ", .strPCNNumber = "", .nvStatus = "Open", .nvLocaleID = "en-GB"})
        Assert.Equal("000", added.ErrorCode)
        Assert.Equal("Payment added to the suspense account successfully", added.ErrorMessage)
        Assert.Equal("XY12ZZZ", Db.Scalar("SELECT nv_Reg FROM tbl_SuspenseAccount WHERE int_SuspenseID = @p0", added.intSuspenseID))
        ' The event's object id is the suspense id, reached through the suspense row's
        ' int_EventID.
        Assert.Equal(added.intSuspenseID, CInt(Db.Scalar("SELECT e.int_ObjectID FROM tbl_Event e JOIN tbl_SuspenseAccount s ON s.int_EventID = e.int_EventID WHERE s.int_SuspenseID = @p0", added.intSuspenseID)))

        ' Removal is called through the method named "cl" on the removal service type.
        Dim removed As RemoveSuspenseAcPaymentResponseInfo = Soap.Call(GetType(RemoveSuspenseAcPayment), "cl",
            New RemoveSuspenseAcPaymentRequestInfo With {.intSuspenseId = added.intSuspenseID, .intAttendantID = 1, .nvLocaleID = "en-GB"})
        Assert.Equal("000", removed.ErrorCode)
        ' Removal sets bit_Removed and keeps the row, which is why the repeat below can find it
        ' and refuse.
        Assert.Equal(1, CInt(Db.Scalar("SELECT bit_Removed FROM tbl_SuspenseAccount WHERE int_SuspenseID = @p0", added.intSuspenseID)))
        ' The row is already marked removed, so the second call returns 001.
        Dim again As RemoveSuspenseAcPaymentResponseInfo = Soap.Call(GetType(RemoveSuspenseAcPayment), "cl",
            New RemoveSuspenseAcPaymentRequestInfo With {.intSuspenseId = added.intSuspenseID, .intAttendantID = 1, .nvLocaleID = "en-GB"})
        Assert.Equal("001", again.ErrorCode)
        Assert.Equal("WSPaymentAlreadyRemoved", again.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Suspense 40, ticket 70: allocating 30 leaves the ticket owing 40 and the suspense row with
    ''' 30 allocated.
    ''' </summary>
    <Fact>
    Public Sub SuspendedPaymentsPayATicketUpToWhatIsLeft()
        Dim suspense = NewSuspense(40D)
        Dim ticket = NewTicket(600, 70D)
        Dim response As SuspendedPaymentResponseInfo = Soap.Call(GetType(SuspendedPayment), "SuspendedPayment", New SuspendedPaymentRequestInfo With {
            .intAttendantId = 1, .intTicketID = CInt(ticket), .intUserAssignedTo = 1, .intStageID = 600, .dtEventDateTime = Now, .strNotes = "From suspense",
            .intSuspenseID = CInt(suspense), .mon_AmountEntered = 30, .monAmountOwedDisplay = "70.00", .monAmountPaidToDateDisplay = "0.00", .nvLocaleId = "en-GB"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(40D, Balance("Ticket", ticket))
        Assert.Equal(30D, CDec(Db.Scalar("SELECT mon_Allocated FROM tbl_SuspenseAccount WHERE int_SuspenseID = @p0", suspense)))
        ' The ticket still owes 40, but only 10 of the suspense payment is left (40 - 30), so 20
        ' is refused.
        Dim tooMuch As SuspendedPaymentResponseInfo = Soap.Call(GetType(SuspendedPayment), "SuspendedPayment", New SuspendedPaymentRequestInfo With {
            .intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 600, .dtEventDateTime = Now, .strNotes = "", .intSuspenseID = CInt(suspense),
            .mon_AmountEntered = 20, .nvLocaleId = "en-GB"})
        Assert.Equal("001", tooMuch.ErrorCode)
        Assert.Equal("WSActionMovedToAnotherState", tooMuch.ErrorMessage)
        ' Only the successful allocation wrote an event.
        Assert.Equal(1, Events("Ticket", ticket))
    End Sub

    ''' <summary>
    ''' The amount entered is always 40 and the claimed stage always 610. The method is called by
    ''' the name "SuspendedPayment" on the permit type.
    ''' </summary>
    Private Shared Function Associate(ByVal permit As Long, ByVal suspense As Long, ByVal nextStage As Integer) As AssociateSuspendedPaymentForPermitResponseInfo
        Return Soap.Call(GetType(AssociateSuspendedPaymentForPermit), "SuspendedPayment", New AssociateSuspendedPaymentForPermitRequestInfo With {
            .intAttendantId = 1, .intPermitID = CInt(permit), .intStageID = 610, .strNotes = "From suspense", .intSuspenseID = CInt(suspense),
            .mon_AmountEntered = 40, .strStatus = "Paid", .strDescCol = "Suspended payment", .intEventTypeID = 8, .intEventDescID = 1,
            .intNextStage = nextStage, .isSaveStage = True})
    End Function

    ''' <summary>
    ''' 40 from suspense clears a permit owing 40, moves it to 611 and records one permit payment.
    ''' </summary>
    <Fact>
    Public Sub SuspendedPaymentsPayAPermitAndMoveIt()
        Dim permit = NewPermit(610, 40D)
        Dim response = Associate(permit, NewSuspense(40D), 611)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(0D, Balance("Permit", permit))
        Assert.Equal(611, Stage("Permit", permit))
        Assert.Equal(1, Payments("Permit", permit))
        ' 612 is not a permitted step from 610, so the call returns 100 before any money moves.
        Dim notAllowed = Associate(NewPermit(610, 40D), NewSuspense(40D), 612)
        Assert.Equal("100", notAllowed.ErrorCode)
        Assert.StartsWith("This operation is not permitted on this Permit", notAllowed.ErrorMessage)
        ' Too little left in the suspense payment: the permit neither moves nor gets an event.
        Dim tooLittle = NewPermit(610, 40D)
        ' 40 is entered but only 10 sits in suspense, so the call is refused.
        Assert.Equal("001", Associate(tooLittle, NewSuspense(10D), 611).ErrorCode)
        Assert.Equal(610, Stage("Permit", tooLittle))
        Assert.Equal(0, Events("Permit", tooLittle))
    End Sub

    ''' <summary>
    ''' The refund goes to the suspense account, and the ticket is claimed to be at 601.
    ''' </summary>
    Private Shared Function Refund(ByVal ticket As Long, ByVal amount As Double) As RefundPaymentResponseInfo
        Return Soap.Call(GetType(RefundPayment), "RefundPayment", New RefundPaymentRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1,
            .strNotes = "Overpaid", .intStageId = 601, .dtEventDateTime = Now, .monAmount = amount, .boolIsRefundToSuspense = True,
            .nvPaymentReference = "RF-1", .nvLocaleID = "en-GB"})
    End Function

    ''' <summary>
    ''' The ticket is overpaid, at -10 with 80 paid. Refunding 10 brings the balance to 0 and
    ''' creates a suspense row of 10, linked from a payment whose source is 'Refund'.
    ''' </summary>
    <Fact>
    Public Sub RefundsToTheSuspenseAccountCannotExceedWhatWasPaid()
        Dim ticket = NewTicket(601, -10D)
        NewPayment("Ticket", ticket, 80D)
        Dim response = Refund(ticket, 10)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(0D, Balance("Ticket", ticket))
        Assert.Equal(10D, CDec(Db.Scalar("SELECT s.mon_Amount FROM tbl_SuspenseAccount s JOIN tbl_Payment p ON p.int_SuspenseID = s.int_SuspenseID WHERE p.int_ObjectID = @p0 AND p.nv_Source = 'Refund'", ticket)))
        ' 100 is more than the 80 paid, so the call returns 110 and writes no further event.
        Dim tooMuch = Refund(ticket, 100)
        Assert.Equal("110", tooMuch.ErrorCode)
        Assert.Equal("The operation Refund Payment respect to Suspense Account has been failed.", tooMuch.ErrorMessage)
        Assert.Equal(1, Events("Ticket", ticket))
    End Sub

    ''' <summary>
    ''' The permits in these tests start at 611, and the refund test expects them at 612 afterwards
    ''' with boolIsSaveStage set.
    ''' </summary>
    Private Shared Function RefundPermit(ByVal permit As Long, ByVal amount As Double) As RefundPermitPaymentResponseInfo
        Return Soap.Call(GetType(RefundPermitPayment), "RefundPermitPayment", New RefundPermitPaymentRequestInfo With {.intPermitID = CInt(permit),
            .intAttendantID = 1, .RefundAmount = amount, .strNotes = "Moved away", .intStageId = 612, .boolIsSaveStage = True, .pstrStatus = "Closed",
            .pstrDescCol = "Refund", .pintEventTypeID = 8, .pintEventDescID = 1, .nvLocaleID = "en-GB"})
    End Function

    ''' <summary>
    ''' A positive refund raises the balance by the refund, from 0 to 25. A refund of 0 closes the
    ''' permit and sets its end date instead.
    ''' </summary>
    <Fact>
    Public Sub PermitPaymentsAreRefundedOrThePermitClosed()
        Dim permit = NewPermit(611, 0D)
        Dim response = RefundPermit(permit, 25)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Permit payment refunded successfully", response.ErrorMessage)
        Assert.Equal(25D, Balance("Permit", permit))
        Assert.Equal(612, Stage("Permit", permit))
        Dim closing = NewPermit(611, 0D)
        Assert.Equal("Permit closed successfully", RefundPermit(closing, 0).ErrorMessage)
        Assert.NotNull(Db.Scalar("SELECT dt_End FROM tbl_Permit WHERE int_PermitID = @p0", closing))
        ' A cancelled permit is refused with the moved-state key even though its stage is
        ' unchanged.
        Dim cancelled = NewPermit(611, 0D)
        Db.Scalar("UPDATE tbl_Permit SET bit_Cancelled = 1 WHERE int_PermitID = @p0", cancelled)
        Assert.Equal("WSActionMovedToAnotherState", RefundPermit(cancelled, 5).ErrorMessage)
    End Sub

    ''' <summary>
    ''' Balance 20 plus the undone 50 gives 70. A second undo of the same payment is refused and
    ''' writes no event.
    ''' </summary>
    <Fact>
    Public Sub UndoPaymentPutsTheAmountBackOnceOnly()
        Dim ticket = NewTicket(601, 20D)
        Dim payment = NewPayment("Ticket", ticket, 50D)
        Dim request As New UndoPaymentRequestInfo With {.intTicketID = CInt(ticket), .intPaymentID = CInt(payment), .intAttendantID = 1,
            .strNotes = "Wrong ticket", .intStageID = 601, .strStatus = "Open", .strDescCol = "Undo payment", .nvLocaleID = "en-GB"}
        Dim response As UndoPaymentResponseInfo = Soap.Call(GetType(UndoPayment), "UndoPayment", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(70D, Balance("Ticket", ticket))
        ' This service reports the refusal with 50000 in ErrorCode and the 001 code in
        ' ErrorMessage.
        Dim again As UndoPaymentResponseInfo = Soap.Call(GetType(UndoPayment), "UndoPayment", request)
        Assert.Equal("50000", again.ErrorCode)
        Assert.Equal("001", again.ErrorMessage)
        Assert.Equal(1, Events("Ticket", ticket))
    End Sub

    ''' <summary>
    ''' Undoing the 45 payment restores the balance to 45 and marks the row undone, so Payments no
    ''' longer counts it.
    ''' </summary>
    <Fact>
    Public Sub UndoPaymentForPermitPutsTheAmountBack()
        Dim permit = NewPermit(611, 0D)
        Dim response As UndoPaymentForPermitResponseInfo = Soap.Call(GetType(UndoPaymentForPermit), "UndoPaymentForPermit", New UndoPaymentForPermitRequestInfo With {
            .intPermitID = CInt(permit), .intPaymentID = CInt(NewPayment("Permit", permit, 45D)), .intAttendantID = 1, .intStageID = 611,
            .strStatus = "Open", .strDescCol = "Undo payment", .nvLocaleID = "en-GB"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(45D, Balance("Permit", permit))
        Assert.Equal(0, Payments("Permit", permit))
    End Sub

    ''' <summary>
    ''' strModifiedDates holds id~date pairs separated by "|". A pair that names another ticket's
    ''' payment makes the service refuse the whole request.
    ''' </summary>
    <Fact>
    Public Sub ModifyPaymentDatesChangesOnlyTheTicketsOwnPayments()
        Dim ticket = NewTicket(601, 0D)
        Dim first = NewPayment("Ticket", ticket, 20D)
        Dim second = NewPayment("Ticket", ticket, 30D)
        Dim request As New ModifyPaymentDateRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 601,
            .strModifiedDates = first & "~2024-01-02 09:00:00|" & second & "~2024-01-03 09:00:00", .strStatus = "Open", .strDescCol = "Modify payment dates", .nvLocaleID = "en-GB"}
        Dim response As ModifyPaymentDateResponseInfo = Soap.Call(GetType(ModifyPaymentDate), "ModifyPaymentDates", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(New DateTime(2024, 1, 3, 9, 0, 0), CDate(Db.Scalar("SELECT dt_PaymentDate FROM tbl_Payment WHERE int_PaymentID = @p0", second)))
        ' The second pair belongs to a new ticket, so the request is refused. The first payment
        ' keeps the date from the first call rather than the new one.
        request.strModifiedDates = first & "~2024-01-05 09:00:00|" & NewPayment("Ticket", NewTicket(601, 0D), 5D) & "~2024-01-04 09:00:00"
        Dim other As ModifyPaymentDateResponseInfo = Soap.Call(GetType(ModifyPaymentDate), "ModifyPaymentDates", request)
        Assert.Equal("002", other.ErrorCode)
        Assert.Equal("OperationNotpermitted", other.ErrorMessage)
        Assert.Equal(New DateTime(2024, 1, 2, 9, 0, 0), CDate(Db.Scalar("SELECT dt_PaymentDate FROM tbl_Payment WHERE int_PaymentID = @p0", first)))
        Assert.Equal(1, Events("Ticket", ticket))
    End Sub

    ''' <summary>
    ''' Two payments on an issued ticket: 20 against a seen 70, then 30 against a seen 50 (70 - 20).
    ''' nextStage 100 keeps the ticket at stage 100.
    ''' </summary>
    <Fact>
    Public Sub ModifyPaymentDatesChecksEveryDateBeforeChangingAny()
        Dim ticket = TicketsTests.Issue()
        Assert.Equal("000", Pay(ticket, 100, 20D, 70D, 100).ErrorCode)
        Assert.Equal("000", Pay(ticket, 100, 30D, 50D, 100).ErrorCode)
        ' GROUP_CONCAT ordered by id gives the two payment ids in creation order.
        Dim ids = CStr(Db.Scalar("SELECT GROUP_CONCAT(int_PaymentID ORDER BY int_PaymentID) FROM tbl_Payment WHERE int_ObjectID = @p0 AND nv_ObjectType = 'Ticket'", ticket)).Split(","c)
        Dim before = Events("Ticket", ticket)
        ' The first date is valid and the second cannot be parsed. The result shows that every
        ' entry is checked before any date is written.
        Dim response As ModifyPaymentDateResponseInfo = Soap.Call(GetType(ModifyPaymentDate), "ModifyPaymentDates", New ModifyPaymentDateRequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 100, .strModifiedDates = ids(0) & "~2024-01-02|" & ids(1) & "~not-a-date",
            .strStatus = "Open", .strDescCol = "Modify payment dates", .nvLocaleID = "en-GB"})
        Assert.Equal("002", response.ErrorCode)
        ' No row for the first payment carries the new date, so nothing was written for the valid
        ' pair either.
        Assert.Equal(0L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_Payment WHERE int_PaymentID = @p0 AND dt_PaymentDate = '2024-01-02'", ids(0))))
        Assert.Equal(before, Events("Ticket", ticket))
    End Sub

    ''' <summary>
    ''' A ticket receipt arrives as base64 and is stored as raw bytes, here 1, 2 and 3. With a stage
    ''' save the ticket also moves from 600 to 601.
    ''' </summary>
    <Fact>
    Public Sub ReceiptsAreAttachedToTicketAndPermitPayments()
        Dim ticket = NewTicket(600, 0D)
        Dim onTicket As AddPaymentReceiptResponseInfo = Soap.Call(GetType(AddPaymentReceipt), "addPaymentReceipt", New AddPaymentReceiptRequestInfo With {
            .intObjectID = CInt(ticket), .intAttendantID = 1, .intOrganizationId = 1, .intSourceType = 0, .binAttachment = Convert.ToBase64String({1, 2, 3}),
            .nvOriginalFileName = "receipt.pdf", .monPaidAmount = 70D, .boolIsSaveStage = True, .intNextStageID = 601, .pstrStatus = "Paid",
            .pstrDescCol = "Receipt", .strNotes = "Receipt scanned", .nvLocaleId = "en-GB"})
        Assert.Equal("000", onTicket.ErrorCode)
        Assert.Equal({CByte(1), CByte(2), CByte(3)}, CType(Db.Scalar("SELECT bin_Attachment FROM tbl_PaymentReceipt WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket), Byte()))
        Assert.Equal(601, Stage("Ticket", ticket))

        Dim permit = NewPermit(610, 0D)
        ' Saving the stage to 612 from 610 is refused. This service returns 50000 in ErrorCode and
        ' the 100 code in ErrorMessage.
        Dim notAllowed As AddPermitReceiptResponseInfo = Soap.Call(GetType(AddPermitReceipt), "AddPermitReceipt", New AddPermitReceiptRequestInfo With {
            .intObjectID = CInt(permit), .intAttendantID = 1, .intSourceType = 1, .binAttachment = "", .boolIsSaveStage = True, .intNextStageID = 612})
        Assert.Equal("50000", notAllowed.ErrorCode)
        Assert.Equal("100", notAllowed.ErrorMessage)
        ' Without a stage save, even an empty attachment is accepted, and the file name is stored.
        Dim onPermit As AddPermitReceiptResponseInfo = Soap.Call(GetType(AddPermitReceipt), "AddPermitReceipt", New AddPermitReceiptRequestInfo With {
            .intObjectID = CInt(permit), .intAttendantID = 1, .intSourceType = 1, .binAttachment = "", .nvOriginalFileName = "permit.pdf",
            .monPaidAmount = 40D, .pstrStatus = "Paid", .pstrDescCol = "Receipt", .strNotes = "", .nvLocaleID = "en-GB"})
        Assert.Equal("000", onPermit.ErrorCode)
        Assert.Equal("permit.pdf", Db.Scalar("SELECT nv_OriginalFileName FROM tbl_PaymentReceipt WHERE nv_ObjectType = 'Permit' AND int_ObjectID = @p0", permit))
    End Sub

    ''' <summary>
    ''' Validation quotes the balance and records the quote in tbl_PaymentRelease. A later release
    ''' of that quote is recorded once, even if repeated, and any rise in the charge since the quote
    ''' is adjusted away.
    ''' </summary>
    <Fact>
    Public Sub ValidatedWebPaymentsAreReleasedOnceAndTheirChargeChangeAdjusted()
        Dim number As String = Nothing
        Dim ticket = NewTicket(600, 50D, number)
        ' One attachment of type 'P' is what fills the image list checked below.
        Db.Insert("INSERT INTO tbl_ObjectAttachment (nv_ObjectType, int_ObjectID, nv_AttachmentType, nv_OriginalFileName) VALUES ('Ticket', @p0, 'P', 'a.jpg')", ticket)
        Dim place = Db.Insert("INSERT INTO tbl_Location (int_OrganisationID, nv_LocationName, nv_Latitude, nv_Longitude) VALUES (1, 'Payment Lane', '51.1', '-0.1')")
        Db.Scalar("UPDATE tbl_Ticket SET int_LocationID = @p0 WHERE int_TicketID = @p1", place, ticket)
        ' The spaced registration still validates against the unspaced stored value.
        Dim valid As ValidateTicketResponse = Soap.Call(GetType(ValidateTicket), "ValidateTicket", New ValidateTicketRequest With {.TicketNumber = number, .CarRegistration = "PY12 ABC"})
        Assert.Equal("yes", valid.Valid)
        ' Amount comes back as a string, so it is parsed with the invariant culture before
        ' comparing.
        Assert.Equal(50D, Decimal.Parse(valid.Amount, Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("Payment Lane", valid.Location)
        Assert.Equal(1, valid.ImageList.Count)
        Assert.Equal(50D, CDec(Db.Scalar("SELECT mon_QuotedAmount FROM tbl_PaymentRelease WHERE nv_TicketNumber = @p0", number)))
        Dim wrongReg As ValidateTicketResponse = Soap.Call(GetType(ValidateTicket), "ValidateTicket", New ValidateTicketRequest With {.TicketNumber = number, .CarRegistration = "ZZ99ZZZ"})
        Assert.Equal("no", wrongReg.Valid)
        Dim noPhotoNumber As String = Nothing
        NewTicket(600, 50D, noPhotoNumber)
        ' A ticket without attachments still validates; its image list may be Nothing or empty.
        Dim noPhoto As ValidateTicketResponse = Soap.Call(GetType(ValidateTicket), "ValidateTicket", New ValidateTicketRequest With {.TicketNumber = noPhotoNumber, .CarRegistration = "PY12ABC"})
        Assert.Equal("yes", noPhoto.Valid)
        Assert.True(noPhoto.ImageList Is Nothing OrElse noPhoto.ImageList.Count = 0)

        ' The charge rose after the quote: the web payment of the quoted 50 is recorded and the rise adjusted away.
        Db.Scalar("UPDATE tbl_Ticket SET mon_Balance = 60 WHERE int_TicketID = @p0", ticket)
        ' After the balance rose from 50 to 60, releasing the quoted 50 records 50 and clears the
        ' extra 10, leaving 0.
        Dim release As New CardPaymentReleaseRequest With {.TicketNumber = number, .Amount = "50", .AuthCode = "WEB123", .Currency = "GBP"}
        Assert.Equal("OK", CType(Soap.Call(GetType(ReleaseRequest), "CardPaymentRelease", release), PaymentAcknowledgementResponse).PaidStatus)
        Assert.Equal("WEB123", Db.Scalar("SELECT nv_AuthCode FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket))
        Assert.Equal(0D, Balance("Ticket", ticket))
        ' Repeating the same release still answers OK, but no second payment is recorded.
        Assert.Equal("OK", CType(Soap.Call(GetType(ReleaseRequest), "CardPaymentRelease", release), PaymentAcknowledgementResponse).PaidStatus)
        Assert.Equal(1, Payments("Ticket", ticket))
    End Sub

    ''' <summary>
    ''' A full pay, report and unpay round trip through the external service. Its pay and unpay
    ''' responses carry numeric codes, while the status response carries codes as strings.
    ''' </summary>
    <Fact>
    Public Sub ExternalServicesPayUnpayAndReportATicket()
        Dim number As String = Nothing
        Dim ticket = NewTicket(600, 70D, number)
        Dim paid As PayCPMSTicketResponse = Soap.Call(GetType(CPMStoADPWebService), "PayCPMSTicket", New PayCPMSTicketRequest With {.TicketNumber = number,
            .PaidAmount = 70, .PaymentDate = Now, .ReceiptNumber = "ADP-1", .PaymentIdentifier = "kiosk", .KioskID = "K7", .KioskPayDateTime = "2024-03-02 10:00"})
        ' 100 with level INFO means the payment was taken; the kiosk id then appears in the
        ' ticket's notes.
        Assert.Equal(100, paid.ResponseCode)
        Assert.Equal("INFO", paid.ResponseLevel)
        Assert.Equal(0D, Balance("Ticket", ticket))
        Assert.Contains("Kiosk K7", CStr(Db.Scalar("SELECT nt_Notes FROM tbl_Notes WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket)))
        ' Every call to the service is logged with the ticket number to this fixed file path.
        Assert.Contains("TicketNumber:" & number, File.ReadAllText("/tmp/torriZa-ExternalWS.log"))

        Dim status As GetPVTStatusResponse = Soap.Call(GetType(CPMStoADPWebService), "GetPVTStatus", New GetPVTStatusRequest With {.TicketNumber = number})
        Assert.Equal("100", status.ResponseCode)
        ' After full payment the status reads PAID with the balance to two decimals, and
        ' IssuedDate is the fixed issue time from NewTicket.
        Assert.Equal("PAID - Balance 0.00", status.ResponseMessage)
        Assert.Equal(New DateTime(2024, 3, 1, 10, 0, 0), status.IssuedDate)

        Dim unpaid As UnPayCPMSTicketResponse = Soap.Call(GetType(CPMStoADPWebService), "UnPayCPMSTicket", New UnPayCPMSTicketRequest With {.TicketNumber = number,
            .PaidAmount = 70, .PaymentDate = Now, .ReceiptNumber = "ADP-1", .PaymentIdentifier = "kiosk"})
        Assert.Equal(100, unpaid.ResponseCode)
        Assert.Equal(70D, Balance("Ticket", ticket))
        ' The payment was already reversed, so a second reversal returns 103.
        Dim noPayment As UnPayCPMSTicketResponse = Soap.Call(GetType(CPMStoADPWebService), "UnPayCPMSTicket", New UnPayCPMSTicketRequest With {.TicketNumber = number,
            .PaidAmount = 70, .PaymentDate = Now, .ReceiptNumber = "ADP-1", .PaymentIdentifier = "kiosk"})
        Assert.Equal(103, noPayment.ResponseCode)
        ' An unknown number returns "101" at level ERROR.
        Dim unknown As GetPVTStatusResponse = Soap.Call(GetType(CPMStoADPWebService), "GetPVTStatus", New GetPVTStatusRequest With {.TicketNumber = "NO-SUCH-PVT"})
        Assert.Equal("101", unknown.ResponseCode)
        Assert.Equal("ERROR", unknown.ResponseLevel)
    End Sub

    ''' <summary>
    ''' The wrapper methods take plain positional arguments and reach the same payments. 20 and 30
    ''' paid against 70 leave 20, reported as OPEN, and both reversals bring the balance back to 70.
    ''' </summary>
    <Fact>
    Public Sub ExternalServiceWrappersReachTheSamePayments()
        Dim number As String = Nothing
        Dim ticket = NewTicket(600, 70D, number)
        Assert.Equal(100, CType(Soap.Call(GetType(PayUnPayTest), "PayCPMSTicketTest", number, 20D, Now, "T-1", "webuser"), PayCPMSTicketResponse).ResponseCode)
        Assert.Equal(100, CType(Soap.Call(GetType(PayUnPayTest), "PayCPMSTicketTest2", number, 30D, Now, "T-2", "kiosk", "K1", "2024-03-02"), PayCPMSTicketResponse).ResponseCode)
        Assert.Equal(20D, Balance("Ticket", ticket))
        Assert.Equal("OPEN - Balance 20.00", CType(Soap.Call(GetType(PayUnPayTest), "GetPVTStatusTest", number), GetPVTStatusResponse).ResponseMessage)
        Assert.Equal(100, CType(Soap.Call(GetType(PayUnPayTest), "UnPayCPMSTicketTest", number, 20D, Now, "T-1", "webuser"), UnPayCPMSTicketResponse).ResponseCode)
        Assert.Equal(100, CType(Soap.Call(GetType(PayUnPayTest), "UnPayCPMSTicketTest2", number, 30D, Now, "T-2", "kiosk"), UnPayCPMSTicketResponse).ResponseCode)
        Assert.Equal(70D, Balance("Ticket", ticket))

        ' The second service version uses the same response codes: 100 on success and 101 for an
        ' unknown ticket.
        Dim paid As PayCPMSTicketResponse = Soap.Call(GetType(CPMStoADPWebService2), "PayCPMSTicket2", New PayCPMSTicketRequest With {.TicketNumber = number,
            .PaidAmount = 70, .PaymentDate = Now, .ReceiptNumber = "V2-1", .PaymentIdentifier = "adp"})
        Assert.Equal(100, paid.ResponseCode)
        Dim unpaid As UnPayCPMSTicketResponse = Soap.Call(GetType(CPMStoADPWebService2), "UnPayCPMSTicket2", New UnPayCPMSTicketRequest With {.TicketNumber = number,
            .PaidAmount = 70, .PaymentDate = Now, .ReceiptNumber = "V2-1", .PaymentIdentifier = "adp"})
        Assert.Equal(100, unpaid.ResponseCode)
        Dim unknown As PayCPMSTicketResponse = Soap.Call(GetType(CPMStoADPWebService2), "PayCPMSTicket2", New PayCPMSTicketRequest With {.TicketNumber = "NO-SUCH-PVT",
            .PaidAmount = 70, .PaymentDate = Now, .ReceiptNumber = "V2-2", .PaymentIdentifier = "adp"})
        Assert.Equal(101, unknown.ResponseCode)
    End Sub

    ''' <summary>
    ''' Payments made through this service are recorded with the source value asserted below.
    ''' </summary>
    <Fact>
    Public Sub TheWebSitePaysThroughCpmsAndReadsTheRealexSettings()
        Dim number As String = Nothing
        Dim ticket = NewTicket(600, 70D, number)
        Dim paid As PayTicketResponse = Soap.Call(GetType(CPMSPvt3), "PayTicket", New PayTicketRequestInfo With {.TicketNumber = number, .PaidAmount = 70,
            .PaymentDate = Now, .ReceiptNumber = "WEB-1"})
        Assert.Equal(100, paid.ResponseCode)
        Assert.Equal(New DateTime(2024, 3, 1, 10, 0, 0), paid.IssuedDate)
        Assert.Equal("realex", Db.Scalar("SELECT nv_Source FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket))
        ' Forcing the ticket to finish stage 602 makes the next payment return 102, and the
        ' payment count stays at 1.
        Db.Scalar("UPDATE tbl_Ticket SET int_StageID = 602 WHERE int_TicketID = @p0", ticket)
        Dim closed As PayTicketResponse = Soap.Call(GetType(CPMSPvt3), "PayTicket", New PayTicketRequestInfo With {.TicketNumber = number, .PaidAmount = 1,
            .PaymentDate = Now, .ReceiptNumber = "WEB-2"})
        Assert.Equal(102, closed.ResponseCode)
        Assert.Equal(1, Payments("Ticket", ticket))

        ' The settings call returns the merchant values for a known ticket and Nothing for an
        ' unknown number.
        Dim config As GetRealexConfigResponse = Soap.Call(GetType(CPMSPvt3), "GetRealexConfig", New GetRealexConfigRequest With {.ticketnumber = number})
        Assert.Equal("hppmerchant", config.MerchantID)
        Assert.Equal("hppsecret", config.SharedSecret)
        Assert.Null(Soap.Call(GetType(CPMSPvt3), "GetRealexConfig", New GetRealexConfigRequest With {.ticketnumber = "NO-SUCH-PVT"}))
    End Sub

End Class
