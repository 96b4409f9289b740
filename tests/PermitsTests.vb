Imports System.IO
Imports torriZa

''' <summary>Permits, scratch-card books and sales, prepay and recharge cards.</summary>
Public Class PermitsTests

    ''' <summary>
    ''' Shared by every caller in this class, so the single generator is not reseeded per call.
    ''' Random instances are not thread-safe, which is why NewNumber locks on it.
    ''' </summary>
    Private Shared ReadOnly Rnd As New Random()

    ''' <summary>A permit number of the 9 characters the external (CPMS) services ask for.</summary>
    Private Shared Function NewNumber() As String
        ' The lock serialises access to the shared Random so concurrent callers cannot interleave
        ' calls to Next.
        SyncLock Rnd
            ' Next excludes its upper bound, so the value lies in 1000000..9999998 and always has
            ' seven digits; with the two-letter prefix the result is always nine characters, e.g.
            ' "PT" & "4821937" gives "PT4821937".
            Return "PT" & Rnd.Next(1000000, 9999999).ToString()
        End SyncLock
    End Function

    ''' <summary>A permit of type 700 (renewal cost 50) at a stage, valid until the given date.</summary>
    Private Shared Function NewPermit(ByVal stage As Integer, Optional ByVal validUntil As Date = Nothing, Optional ByVal reg As String = Nothing,
                                      Optional ByVal number As String = Nothing, Optional ByVal balance As Decimal = 0) As Long
        ' A Date cannot be null, so Nothing here means the default minimum date; any caller that
        ' omits validUntil gets an end ten days from today. A caller therefore cannot ask for the
        ' minimum date itself.
        If validUntil = Nothing Then validUntil = Today.AddDays(10)
        ' The permit always belongs to organisation 1 with type and zone 700 and an amount of 50.
        ' Its start is exactly one year before its end, and the balance defaults to 0. A missing
        ' number is replaced by a fresh random one, and the new permit's id is returned for the
        ' lookups below.
        Return Db.Insert("INSERT INTO tbl_Permit (nv_PermitNumber, int_OrganisationID, int_PermitTypeID, int_PermitZoneID, int_StageID, nv_VRM, " &
            "dt_Start, dt_End, mon_Amount, mon_Balance) VALUES (@p0, 1, 700, 700, @p1, @p2, @p3, @p4, 50, @p5)",
            If(number, NewNumber()), stage, reg, validUntil.AddYears(-1), validUntil, balance)
    End Function

    Private Shared Function PermitValue(ByVal column As String, ByVal id As Long) As Object
        Return Db.Scalar("SELECT " & column & " FROM tbl_Permit WHERE int_PermitID = @p0", id)
    End Function

    ''' <summary>
    ''' Same lookup as PermitValue, but against the scratch-card sale row keyed by its sale id.
    ''' </summary>
    Private Shared Function SaleValue(ByVal column As String, ByVal id As Long) As Object
        Return Db.Scalar("SELECT " & column & " FROM tbl_ScratchCardSale WHERE int_ScratchCardSaleID = @p0", id)
    End Function

    ''' <summary>
    ''' Creates a scratch-card sale through the service itself rather than by a direct insert, so
    ''' the sale starts in whatever stage and balance the service sets. The book count is derived
    ''' from the comma list, e.g. "B1,B2" gives 2.
    ''' </summary>
    Private Shared Function NewSale(ByVal books As String, ByVal total As Decimal) As Integer
        Dim response As IssueScratchCardPermitResponseInfo = Soap.Call(GetType(IssueScratchCardPermit), "IssueScratchCardPermit",
            New IssueScratchCardPermitRequestInfo With {.intAttendantID = 1, .intOrganisationID = 1, .intBookCount = books.Split(","c).Length,
            .monSuggestedCost = total, .int_ScratchCardTypeID = 700, .int_ScratchCardZoneID = 700, .strBookSeries = books, .strNotes = "", .nvLocaleId = "en"})
        ' Failing here stops a test at setup, so later assertions never run against a sale that
        ' was not created.
        Assert.Equal("000", response.ErrorCode)
        Return response.intScratchCardSaleID
    End Function

    ''' <summary>
    ''' Produces two book series that share one random stem and differ only in the last digit.
    ''' </summary>
    Private Shared Function Books() As String
        ' With n = "PT1234567" the result is "BPT12345671,BPT12345672". That is a comma list of
        ' exactly two books, which NewSale counts as 2.
        Dim n = NewNumber()
        Return "B" & n & "1,B" & n & "2"
    End Function

    ''' <summary>
    ''' Builds an addPermit request for a type-700 permit at stage 701 costing 50, valid for one
    ''' year from today. Passing an empty number leaves the service to choose one, as the
    ''' auto-numbering test relies on.
    ''' </summary>
    Private Shared Function NewPermitRequest(ByVal number As String) As addPermitRequestInfo
        Return New addPermitRequestInfo With {.intAttendantID = 1, .intOrganisationID = 1, .strPermitNumber = number, .intPermitTypeId = 700,
            .intPermitZoneId = 700, .dtIssueDate = Today, .dtValidUntil = Today.AddYears(1), .dtDOA = Today, .strSurName = "Lee", .strStreetName = "High St",
            .intStageID = 701, .strEventNotes = "new permit", .strVehicleDetails = "AB12CDE", .monPermitCost = 50, .intNoOfVehiclesAdded = 1, .nvLocaleID = "en"}
    End Function

    ''' <summary>
    ''' Checks that the service hands out a number, that an add without a number takes that number,
    ''' and that the following call moves on to another one.
    ''' </summary>
    <Fact>
    Public Sub AutoGeneratePermitNumberFollowsTheLastNumberIssued()
        ' The same request object is sent twice. The second answer differs only because a permit
        ' was stored in between.
        Dim request As New AutoGeneratePermitNumberRequestInfo With {.intOrganisationID = 1, .intAttendantId = 1}
        Dim first As AutoGeneratePermitNumberResponseInfo = Soap.Call(GetType(AutoGeneratePermitNumber), "AutoGeneratePermitNumberToClient", request)
        Assert.Equal("000", first.ErrorCode)
        ' The generated number has six characters, unlike the nine-character numbers NewNumber
        ' produces, so the two kinds cannot collide in these tests.
        Assert.Equal(6, first.strPermitNumber.Length)
        ' An empty permit number makes the service assign the number it would generate.
        Dim added As addPermitResponseInfo = Soap.Call(GetType(AddPermit), "addPermit", NewPermitRequest(""))
        Assert.Equal("000", added.ErrorCode)
        ' The stored number must equal the one returned by the first call, which shows both paths
        ' draw from the same sequence.
        Assert.Equal(first.strPermitNumber, PermitValue("nv_PermitNumber", added.intPermitId))
        Dim nextOne As AutoGeneratePermitNumberResponseInfo = Soap.Call(GetType(AutoGeneratePermitNumber), "AutoGeneratePermitNumberToClient", request)
        Assert.Equal("000", nextOne.ErrorCode)
        ' Only inequality is checked, not a particular increment, since other permits may be
        ' numbered between the two calls.
        Assert.NotEqual(first.strPermitNumber, nextOne.strPermitNumber)
    End Sub

    ''' <summary>
    ''' Adding a permit twice with one number: the first call stores it, the second is refused.
    ''' </summary>
    <Fact>
    Public Sub AddPermitAddsThePermitAndRefusesADuplicateNumber()
        Dim number = NewNumber()
        Dim response As addPermitResponseInfo = Soap.Call(GetType(AddPermit), "addPermit", NewPermitRequest(number))
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Permit added successfully", response.ErrorMessage)
        Assert.Equal(number, PermitValue("nv_PermitNumber", response.intPermitId))
        Assert.Equal(701, CInt(PermitValue("int_StageID", response.intPermitId)))
        Assert.Equal("Lee", PermitValue("nv_SurName", response.intPermitId))

        ' A fresh request with the same number; every other field is identical, so only the number
        ' can cause the refusal.
        Dim again As addPermitResponseInfo = Soap.Call(GetType(AddPermit), "addPermit", NewPermitRequest(number))
        Assert.Equal("001", again.ErrorCode)
        Assert.Equal("DuplicatePermitNumber", again.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Edits a permit at stage 701, then retries while claiming stage 700 to show that an edit is
    ''' refused when the permit is no longer at the stage the caller saw.
    ''' </summary>
    <Fact>
    Public Sub EditPermitChangesThePermitAtTheStageSeen()
        Dim id = NewPermit(701)
        ' The permit id is sent as a string here, unlike most other requests, and the zone differs
        ' from the stored 700. The cost is raised to 80 against a stored amount of 50.
        Dim request As New EditPermitRequestInfo With {.intPermitID = CStr(id), .intAttendantID = 1, .intOrganisationID = 1, .intPermitTypeId = 700,
            .intPermitZoneId = 701, .dtIssueDate = Today, .dtValidUntil = Today.AddYears(1), .dtDOA = Today, .strSurName = "Moore", .intStageID = 701,
            .strEventNotes = "edited", .monPermitCost = 80, .pstrStatus = "Open", .pstrDescCol = "EditPermit", .nvLocaleID = "en"}
        Dim response As EditPermitResponseInfo = Soap.Call(GetType(EditPermit), "EditPermit", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(CInt(id), response.intPermitId)
        Assert.Equal("Moore", PermitValue("nv_SurName", id))
        ' The balance starts at 0, and raising the cost from 50 to 80 adds the difference: 0 + (80
        ' - 50) = 30.
        Assert.Equal(30D, CDec(PermitValue("mon_Balance", id)))

        ' The permit really sits at 701, so claiming 700 makes the service treat it as moved by
        ' someone else.
        request.intStageID = 700
        Dim moved As EditPermitResponseInfo = Soap.Call(GetType(EditPermit), "EditPermit", request)
        Assert.Equal("100", moved.ErrorCode)
        Assert.Equal("WSPermitMovedToAnotherStage", moved.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Changes a permit's vehicle and contact details, then tries to give it a number another
    ''' permit already holds.
    ''' </summary>
    <Fact>
    Public Sub EditViewPermitChangesTheDetailsAndKeepsNumbersUnique()
        ' A permit holding this number is created first, so the later rename has something to
        ' clash with.
        Dim taken = NewNumber()
        NewPermit(701, number:=taken)
        ' The permit being edited gets its own random number. The first call leaves
        ' strPermitNumber unset and therefore cannot clash.
        Dim id = NewPermit(701)
        Dim request As New EditViewPermitRequestInfo With {.intPermitID = CInt(id), .intAttendantID = 1, .strReg = "EV12VEW", .intPermitTypeId = 700,
            .intPermitZoneId = 700, .strColour = "Red", .strVehicleType = "Car", .dtIssueDate = Today, .dtValidUntil = Today.AddYears(1),
            .dtTaxExpiry = New Date(1980, 1, 1), .dtDOA = Today, .dtDateandTimeIssued = Now, .strContactName = "Eve", .strEventNotes = "viewed"}
        Dim response As EditViewPermitResponseInfo = Soap.Call(GetType(EditViewPermit), "EditViewPermit", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Permit Updated Successfully.", response.ErrorMessage)
        Assert.Equal("EV12VEW", PermitValue("nv_VRM", id))
        Assert.Equal("Eve", PermitValue("nv_ContactName", id))

        ' Reusing the request with the taken number isolates the duplicate check as the only
        ' change.
        request.strPermitNumber = taken
        Dim duplicate As EditViewPermitResponseInfo = Soap.Call(GetType(EditViewPermit), "EditViewPermit", request)
        Assert.Equal("001", duplicate.ErrorCode)
    End Sub

    ''' <summary>
    ''' Adds a grace period after every existing one for organisation 1, then shows that a second
    ''' period with the same effective date is refused.
    ''' </summary>
    <Fact>
    Public Sub GracePeriodsTakeEffectInDateOrder()
        ' Reads the latest effective date already stored, so each run can pick a date that no
        ' earlier run has used.
        Dim latest = Db.Scalar("SELECT MAX(dt_EffectiveDate) FROM tbl_PermitGracePeriod WHERE int_OrganisationID = 1")
        ' With no stored period the first effective date is yesterday. Otherwise it is the day
        ' after the latest stored one, which keeps the dates ascending across runs.
        Dim effective As Date = If(latest Is Nothing, Today.AddDays(-1), CDate(latest).AddDays(1))
        Dim request As New EditPermitGracePeriodRequestInfo With {.intAttendantID = 1, .intOrganisationID = 1, .intGracePeriod = "15",
            .dtEffectiveDate = effective, .strStatus = "Open", .strDescCol = "GracePeriod", .intEventTypeID = "1", .intEventDescID = "1", .nvLocaleID = "en"}
        ' The service method is named "cm". The grace period travels as the string "15" and is
        ' read back as the integer 15.
        Dim response As EditPermitGracePeriodResponseInfo = Soap.Call(GetType(EditPermitGracePeriod), "cm", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(15, CInt(Db.Scalar("SELECT int_GracePeriod FROM tbl_PermitGracePeriod WHERE int_OrganisationID = 1 AND dt_EffectiveDate = @p0", effective)))

        ' The identical request repeats the effective date just stored, which the service answers
        ' with "001".
        Dim again As EditPermitGracePeriodResponseInfo = Soap.Call(GetType(EditPermitGracePeriod), "cm", request)
        Assert.Equal("001", again.ErrorCode)
    End Sub

    ''' <summary>
    ''' Every service variant that looks up a single permit must report the same type, fee and flags
    ''' for a stage-701 permit.
    ''' </summary>
    <Fact>
    Public Sub GetPermitFindsThePermitAndItsRenewalFee()
        Dim number = NewNumber()
        NewPermit(701, number:=number)
        ' Two variants take a request object and two take the number and locale as plain
        ' arguments, yet all four return the same response type, so one loop can check them.
        Dim responses As New List(Of GetPermitResponse) From {
            Soap.Call(GetType(CPMSPermits), "GetPermit", New GetPermitRequest With {.PermitNumber = number, .LocaleID = "en"}),
            Soap.Call(GetType(CPMSPermits2), "GetPermit2", New GetPermitRequest With {.PermitNumber = number, .LocaleID = "en"}),
            Soap.Call(GetType(CPMSWSTest), "GetPermitTest", number, "en"),
            Soap.Call(GetType(CPMSWSTest), "GetPermitTest2", number, "en")}
        For Each response In responses
            ' "501" is the found code and "502", below, the not-found code for this lookup.
            Assert.Equal("501", response.ResponseCode)
            Assert.Equal(number, response.permitNumber)
            Assert.Equal("Resident permit", response.type)
            ' The renewal fee equals the 50 stored by NewPermit as the permit amount.
            Assert.Equal(50D, response.renewalFees)
            Assert.True(response.renewable)
            Assert.True(response.processPayment)
        Next
        ' NewNumber always starts with "PT", so a "PX" number never matches a permit this class
        ' created.
        Dim missing As GetPermitResponse = Soap.Call(GetType(CPMSWSTest), "GetPermitTest", "PX0000000", "en")
        Assert.Equal("502", missing.ResponseCode)
    End Sub

    ''' <summary>
    ''' Looks up permits by registration through four services and the handheld variant, and checks
    ''' the not-found code.
    ''' </summary>
    <Fact>
    Public Sub GetPermitByRegListsThePermitsOfAVehicle()
        ' Prefixing a fresh random number makes the registration unique, so exactly one permit
        ' carries it.
        Dim reg = "R" & NewNumber()
        Dim number = NewNumber()
        NewPermit(701, reg:=reg, number:=number)
        Dim request As New GetPermitByRegRequest With {.Reg = reg, .LocaleID = "en"}
        Dim responses As New List(Of GetPermitByRegResponse) From {
            Soap.Call(GetType(CPMSPermits), "GetPermitByReg", request),
            Soap.Call(GetType(CPMSPermits2), "GetPermitByReg2", request),
            Soap.Call(GetType(CPMSWSTest), "GetPermitByRegTest", reg, 0, 0, "0", "en"),
            Soap.Call(GetType(CPMSWSTest), "GetPermitByRegTest2", reg, 0, 0, "0", "en")}
        For Each response In responses
            Assert.Equal("701", response.ResponseCode)
            ' Single throws if the list is empty or holds more than one permit, so this also
            ' checks that nothing else matched.
            Assert.Equal(number, response.PermitList.Single().PermitNumber)
            Assert.Equal(50D, response.PermitList.Single().renewalFees)
        Next
        ' The handheld lookup takes a plate number and returns its own list type carrying the
        ' stage and zone name.
        Dim hh As HHGetPermitByRegResponse = Soap.Call(GetType(HHgetPermitData), "HHGetPermitByReg", New HHGetPermitByRegRequest With {.plateNumber = reg, .locale = "en"})
        Assert.Equal("701", hh.ResponseCode)
        Assert.Equal(701, hh.HHPermitList.Single().stageID)
        ' The permit was inserted with zone 700, and the test expects that zone's name to come
        ' back as "Zone A".
        Assert.Equal("Zone A", hh.HHPermitList.Single().zone)
        ' Adding "NO" in front yields a registration no permit has, which gives the "702"
        ' empty-result code.
        Dim none As GetPermitByRegResponse = Soap.Call(GetType(CPMSPermits), "GetPermitByReg", New GetPermitByRegRequest With {.Reg = "NO" & reg, .LocaleID = "en"})
        Assert.Equal("702", none.ResponseCode)
    End Sub

    <Fact>
    Public Sub RenewPermitCPMRenewsAndTakesThePaymentWithTheAdminFee()
        ' 52.00 against a fee of 50.00: the 2.00 admin fee is added to the balance (stage 105), then the payment
        ' moves the permit to 'renewed' (114).
        Dim calls As New List(Of Func(Of String, RenewPermitResponse)) From {
            Function(n) Soap.Call(GetType(CPMSPermits), "RenewPermit", New RenewPermitRequest With {.permitNumber = n, .paymentDate = Now.AddMinutes(-1), .transactionID = "T1", .amount = 52}),
            Function(n) Soap.Call(GetType(CPMSPermits2), "RenewPermit2", New RenewPermitRequest With {.permitNumber = n, .paymentDate = Now.AddMinutes(-1), .transactionID = "T2", .amount = 52}),
            Function(n) Soap.Call(GetType(CPMSWSTest), "RenewPermitTest", n, Now.AddMinutes(-1), "T3", 52D),
            Function(n) Soap.Call(GetType(CPMSWSTest), "RenewPermitTest2", n, Now.AddMinutes(-1), "T4", 52D, "kiosk", "K1", Now.ToString())}
        ' Each variant renews its own fresh permit, so one variant's renewal cannot affect the
        ' next.
        For Each renew In calls
            Dim number = NewNumber()
            ' The permit ends ten days from today; this fixes the old end date that the new period
            ' follows.
            Dim id = NewPermit(701, Today.AddDays(10), number:=number)
            Dim response = renew(number)
            Assert.Equal("000", response.ResponseCode)
            Assert.Equal(114, CInt(PermitValue("int_StageID", id)))
            ' The new period starts the day after the old end and lasts one year less a day. With
            ' the old end at today + 10, it starts at today + 11 and ends at (today + 11) + 1 year
            ' - 1 day.
            Assert.Equal(Today.AddDays(11).AddYears(1).AddDays(-1), CDate(PermitValue("dt_End", id)))
            Assert.Equal(0D, CDec(PermitValue("mon_Balance", id)))
            ' The payment row records the whole 52, including the admin fee, not just the 50
            ' renewal fee.
            Assert.Equal(52D, CDec(Db.Scalar("SELECT mon_Amount FROM tbl_PermitPayment WHERE nv_ObjectType = 'Permit' AND int_ObjectID = @p0", id)))
        Next
    End Sub

    ''' <summary>
    ''' A payment of exactly the fee renews the permit without adding anything to the balance. An
    ''' unknown number gives "601".
    ''' </summary>
    <Fact>
    Public Sub RenewPermitCPMTakesTheExactFee()
        ' No admin fee: the renewal waits at 'renewal payment due' (105) and the payment moves it to 'renewed' (114).
        Dim number = NewNumber()
        ' Stage 701 and a ten-day expiry put the permit in the same position as in the admin-fee
        ' test.
        Dim id = NewPermit(701, Today.AddDays(10), number:=number)
        Dim response As RenewPermitResponse = Soap.Call(GetType(CPMSWSTest), "RenewPermitTest", number, Now.AddMinutes(-1), "T5", 50D)
        Assert.Equal("000", response.ResponseCode)
        Assert.Equal(114, CInt(PermitValue("int_StageID", id)))
        Assert.Equal(0D, CDec(PermitValue("mon_Balance", id)))
        Assert.Equal(50D, CDec(Db.Scalar("SELECT mon_Amount FROM tbl_PermitPayment WHERE nv_ObjectType = 'Permit' AND int_ObjectID = @p0", id)))

        ' A freshly generated number is never inserted, so no permit matches it.
        Dim missing As RenewPermitResponse = Soap.Call(GetType(CPMSWSTest), "RenewPermitTest", NewNumber(), Now.AddMinutes(-1), "T6", 50D)
        Assert.Equal("601", missing.ResponseCode)
    End Sub

    ''' <summary>
    ''' Issues a stage-700 permit from the waiting list with a new number, then shows that a second
    ''' issue is refused.
    ''' </summary>
    <Fact>
    Public Sub IssuePermitFromWaitingListIssuesItOnce()
        ' The permit starts at 700, the stage this request claims the permit is at.
        Dim id = NewPermit(700)
        Dim number = NewNumber()
        Dim request As New WS.IssuePermitFromWaitingListRequestInfo With {.intPermitID = CInt(id), .intAttendantID = 1, .strPermitNumber = number,
            .strReg = "WL12IST", .intPermitTypeId = 700, .intPermitZoneId = 700, .strColour = "Blue", .strVehicleType = "Car", .dtIssueDate = Today,
            .dtValidUntil = Today.AddYears(1), .dtTaxExpiry = New Date(1980, 1, 1), .dtDOA = Today, .dtDateandTimeIssued = Now, .strEventNotes = "issued", .intStageId = 700}
        Dim response As WS.IssuePermitFromWaitingListResponseInfo = Soap.Call(GetType(WS.IssuePermitFromWaitingList), "IssuePermitFromWaitingList", request)
        Assert.Equal("000", response.ErrorCode)
        ' Issuing moves the permit from 700 to 701 and replaces its number with the one in the
        ' request.
        Assert.Equal(701, CInt(PermitValue("int_StageID", id)))
        Assert.Equal(number, PermitValue("nv_PermitNumber", id))

        ' The unchanged request still claims stage 700 while the permit now sits at 701, so the
        ' repeat gets "001".
        Dim again As WS.IssuePermitFromWaitingListResponseInfo = Soap.Call(GetType(WS.IssuePermitFromWaitingList), "IssuePermitFromWaitingList", request)
        Assert.Equal("001", again.ErrorCode)
    End Sub

    ''' <summary>
    ''' Printing the letter counts the print. A request claiming the wrong stage is refused.
    ''' </summary>
    <Fact>
    Public Sub PrintLetterRecordsThePrint()
        Dim id = NewPermit(701)
        Dim request As New PrintPermitletterRequestInfo With {.intPermitID = CInt(id), .intAttendantId = 1, .dtEventDateTime = Now, .intStageID = 701,
            .ntxtEventNotes = "printed", .nvOperation = "PrintPermit", .nvEventDateTime = Now.ToString(), .nvLocaleID = "en"}
        Dim response As PrintPermitletterResponseInfo = Soap.Call(GetType(PrintPermit), "PrintLetter", request)
        Assert.Equal("000", response.ErrorCode)
        ' A new permit's print count starts at zero, so one print gives 1.
        Assert.Equal(1, CInt(PermitValue("int_PrintCount", id)))

        ' The permit is at 701, so claiming 700 is treated as the permit having moved on.
        request.intStageID = 700
        Dim moved As PrintPermitletterResponseInfo = Soap.Call(GetType(PrintPermit), "PrintLetter", request)
        Assert.Equal("001", moved.ErrorCode)
        Assert.Equal("WSActionMovedToAnotherState", moved.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Reissuing moves a stage-701 permit to 702 and stores the new vehicle details. A permit at
    ''' 703 is refused with "002".
    ''' </summary>
    <Fact>
    Public Sub ReissuePermitMovesItUnlessItIsRevoked()
        Dim id = NewPermit(701)
        Dim request As New ReissuePermitRequestInfo With {.intPermitID = CInt(id), .intAttendantID = 1, .dtReissueDate = Today, .dtValidUntil = Today.AddYears(1), .strVehicleDetails = "RE12ISS",
            .intNoOfVehiclesAdded = 1, .intNewStageID = 702, .boolIsSaveStage = True, .nvStatus = "Open", .nvDesc = "Reissue", .nvLocaleID = "en"}
        Dim response As ReissuePermitResponseInfo = Soap.Call(GetType(ReissuePermit), "ReissuePermit", request)
        Assert.Equal("000", response.ErrorCode)
        ' The permit takes the stage named by intNewStageID, because boolIsSaveStage is set.
        Assert.Equal(702, CInt(PermitValue("int_StageID", id)))
        Assert.Equal("RE12ISS", PermitValue("nt_VehicleDetails", id))

        ' Stage 703 is the stage the revoke test moves a permit to, so this permit stands in for a
        ' revoked one.
        request.intPermitID = CInt(NewPermit(703))
        Dim revoked As ReissuePermitResponseInfo = Soap.Call(GetType(ReissuePermit), "ReissuePermit", request)
        Assert.Equal("002", revoked.ErrorCode)
        Assert.Equal("WSActionMovedToAnotherState", revoked.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Renews a stage-701 permit through the back-office service and shows that a stage-700 permit
    ''' cannot be renewed.
    ''' </summary>
    <Fact>
    Public Sub RenewPermitRenewsAndChargesTheRenewal()
        Dim id = NewPermit(701)
        ' The request asks for stage 114, but the service decides the stage itself, as the
        ' assertions that follow show.
        Dim request As New RenewPermitRequestInfo With {.intPermitID = CInt(id), .intAttendantID = 1, .dtIssueDate = Today, .dtValidUntil = Today.AddYears(1),
            .dtDOA = Today, .strEventNotes = "renewed", .intNewStageId = 114, .boolIsSaveStage = True, .pstrStatus = "Open", .pstrDescCol = "RenewPermit", .nvLocaleID = "en"}
        Dim response As RenewPermitResponseInfo = Soap.Call(GetType(RenewPermit), "RenewPermit", request)
        Assert.Equal("000", response.ErrorCode)
        ' The resident permit's type takes payment: renewed, it waits at 'renewal payment due'.
        Assert.Equal(105, CInt(PermitValue("int_StageID", id)))
        ' The new end date is the dtValidUntil sent in the request, not a date derived from the
        ' old end.
        Assert.Equal(Today.AddYears(1), CDate(PermitValue("dt_End", id)))
        ' The balance was 0 and the renewal charges the type's 50, leaving 50 owed until payment.
        Assert.Equal(50D, CDec(PermitValue("mon_Balance", id)))

        ' The request is reused unchanged except for the permit, so only the stage-700 starting
        ' point causes the refusal.
        request.intPermitID = CInt(NewPermit(700))
        Dim notAllowed As RenewPermitResponseInfo = Soap.Call(GetType(RenewPermit), "RenewPermit", request)
        Assert.Equal("100", notAllowed.ErrorCode)
        Assert.Equal("WSRenewPermit2", notAllowed.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Revokes a permit once. A repeat with the old stage and a repeat with the revoked stage are
    ''' each refused with a different code.
    ''' </summary>
    <Fact>
    Public Sub RevokeEndsThePermitOnce()
        Dim id = NewPermit(701)
        Dim request As New RevokePermitRequestInfo With {.intPermitID = CInt(id), .intAttendantID = 1, .strAddNote = "revoked", .dtEventDateTime = Now,
            .intStageID = 701, .nvStatus = "Closed", .nvDesc = "Revoke", .intNewStageID = 703, .boolIsSaveStage = True, .nvLocaleID = "en"}
        Dim response As RevokePermitResponseInfo = Soap.Call(GetType(RevokePermit), "Revoke", request)
        Assert.Equal("000", response.ErrorCode)
        ' Revocation moves the permit from 701 to the requested 703.
        Assert.Equal(703, CInt(PermitValue("int_StageID", id)))

        ' The request still claims 701 while the permit is at 703, which is reported as cancelled
        ' by another user.
        Dim moved As RevokePermitResponseInfo = Soap.Call(GetType(RevokePermit), "Revoke", request)
        Assert.Equal("001", moved.ErrorCode)
        Assert.Equal("WSPermitCancelledByAnotherUser", moved.ErrorMessage)
        ' Now the claimed stage matches, but a permit already at 703 cannot be revoked again, so
        ' the code is "002".
        request.intStageID = 703
        Dim finished As RevokePermitResponseInfo = Soap.Call(GetType(RevokePermit), "Revoke", request)
        Assert.Equal("002", finished.ErrorCode)
        Assert.Equal("WSActionNotPermitted", finished.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Builds a cash payment (type 1) for the given permit and claimed stage, with receipt "R1" and
    ''' next stage 114. The card and voucher fields are empty strings, and cost and total are both
    ''' set to the amount. Friend makes it callable from elsewhere in the test assembly.
    ''' </summary>
    Friend Shared Function CashPayment(ByVal id As Long, ByVal stage As Integer, ByVal amount As Decimal) As payPermitRequestInfo
        Return New payPermitRequestInfo With {.intPermitID = CInt(id), .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = stage, .intPaymentTypeID = 1,
            .ntxtEventNotes = "", .nvCardNumber = "", .nvCardExpiryMonth = "", .nvCardExpiryYear = "", .nvCardPin = "", .nvCardSecurityNumber = "",
            .nvReceiptNumber = "R1", .nvChequeNumber = "", .nvContactName = "", .nvPayeeName = "Ann", .nvPayeeAddress = "", .nvVoucherSerialNo = "",
            .nvVoucherPinNo = "", .nvSMSNumber = "", .monPermitCost = amount, .monPermitTotal = amount, .nvDesc = "PayPermit", .nvStatus = "Open",
            .bitPayment = True, .intNextStage = 114, .bitSaveStage = True, .dtPaymentDate = Now, .nvLocaleID = "en"}
    End Function

    ''' <summary>
    ''' Pays off a stage-105 permit in cash. A repeat, and a payment for a stage-700 permit, are
    ''' each refused with a different code.
    ''' </summary>
    <Fact>
    Public Sub PayPermitRecordsThePaymentAndMovesThePermit()
        ' Stage 105 with a balance of 50 is the state a renewal leaves behind, as
        ' RenewPermitRenewsAndChargesTheRenewal shows.
        Dim id = NewPermit(105, balance:=50)
        Dim response As payPermitResponseInfo = Soap.Call(GetType(PayPermit), "payPermit", CashPayment(id, 105, 50))
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(114, CInt(PermitValue("int_StageID", id)))
        Assert.Equal(0D, CDec(PermitValue("mon_Balance", id)))
        Assert.Equal("R1", Db.Scalar("SELECT nv_ReceiptNumber FROM tbl_PermitPayment WHERE nv_ObjectType = 'Permit' AND int_ObjectID = @p0", id))

        ' The repeat still claims stage 105 while the permit is now at 114, so it is refused as
        ' moved.
        Dim moved As payPermitResponseInfo = Soap.Call(GetType(PayPermit), "payPermit", CashPayment(id, 105, 50))
        Assert.Equal("001", moved.ErrorCode)
        ' Here the claimed stage is correct, but 700 is not a stage from which payment may move
        ' the permit, giving "100" instead of "001".
        Dim notNext As payPermitResponseInfo = Soap.Call(GetType(PayPermit), "payPermit", CashPayment(NewPermit(700, balance:=50), 700, 50))
        Assert.Equal("100", notNext.ErrorCode)
    End Sub

    ''' <summary>
    ''' Pays the same permit by card twice: first without gateway approval, then with it.
    ''' </summary>
    <Fact>
    Public Sub PayPermitByCardIsPaidOnlyWhenTheGatewayApproves()
        Dim id = NewPermit(105, balance:=50)
        ' Starts from the cash request and switches it to payment type 2 with card details, so
        ' every other field stays as in the cash test.
        Dim request = CashPayment(id, 105, 50)
        request.intPaymentTypeID = 2 : request.intCardTypeID = 1 : request.nvCardNumber = "4111111111111111"
        request.nvCardExpiryMonth = "12" : request.nvCardExpiryYear = "2030" : request.nvCardSecurityNumber = "123"
        Dim declined As payPermitResponseInfo = Soap.Call(GetType(PayPermit), "payPermit", request)
        ' A declined card leaves the stage at 105 and the balance at 50, so nothing is recorded as
        ' paid.
        Assert.Equal("101", declined.ErrorCode)
        Assert.Equal(105, CInt(PermitValue("int_StageID", id)))
        Assert.Equal(50D, CDec(PermitValue("mon_Balance", id)))

        ' The test expects the gateway to approve once this empty marker file exists in the temp
        ' folder. Only its presence matters, since its contents are empty.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "torriZa-gateway-approve"), "")
        ' The very same request object is resent, so the marker file is the only thing that
        ' differs between the two calls.
        Dim approved As payPermitResponseInfo = Soap.Call(GetType(PayPermit), "payPermit", request)
        Assert.Equal("000", approved.ErrorCode)
        Assert.Equal(114, CInt(PermitValue("int_StageID", id)))
        ' An approved payment stores an authorisation code on the payment row; only its presence
        ' is checked, not its value.
        Assert.NotNull(Db.Scalar("SELECT nv_AuthCode FROM tbl_PermitPayment WHERE nv_ObjectType = 'Permit' AND int_ObjectID = @p0", id))
    End Sub

    ''' <summary>
    ''' Adjusts a permit balance and moves it to 105, then shows that a target stage with no set-up
    ''' is refused without touching the balance.
    ''' </summary>
    <Fact>
    Public Sub AdjustPermitBalanceAddsTheAmountAndMovesThePermit()
        Dim id = NewPermit(701)
        ' The adjustment is added to the existing balance of 0, moving the permit to 105.
        Dim request As New AdjustPermitBalanceRequestInfo With {.intPermitID = CInt(id), .intAttendantID = 1, .AdjustedAmount = 12.5, .strNotes = "fee",
            .intNewStageId = 105, .boolIsSaveStage = True, .pstrStatus = "Open", .pstrDescCol = "AdjustPermitBalance", .nvLocaleID = "en"}
        Dim response As AdjustPermitBalanceResponseInfo = Soap.Call(GetType(AdjustPermitBalance), "AdjustPermitBalance", request)
        Assert.Equal("000", response.ErrorCode)
        ' 0 + 12.5 = 12.5.
        Assert.Equal(12.5D, CDec(PermitValue("mon_Balance", id)))
        Assert.Equal(105, CInt(PermitValue("int_StageID", id)))

        ' Stage 700 has no set-up as a target from here, which yields "WSStageNotSetup".
        request.intNewStageId = 700
        Dim notAllowed As AdjustPermitBalanceResponseInfo = Soap.Call(GetType(AdjustPermitBalance), "AdjustPermitBalance", request)
        Assert.Equal("100", notAllowed.ErrorCode)
        Assert.Equal("WSStageNotSetup", notAllowed.ErrorMessage)
        ' The balance is still 12.5, so a refused adjustment does not add the amount again.
        Assert.Equal(12.5D, CDec(PermitValue("mon_Balance", id)))
    End Sub

    ''' <summary>
    ''' Sells two books under one sales number, then shows that the same sales number cannot be used
    ''' for a second sale.
    ''' </summary>
    <Fact>
    Public Sub AddScratchCardSellsTheBooksUnderOneSalesNumber()
        ' A random "S" prefixed number keeps the sales number unique to this run.
        Dim salesNumber = "S" & NewNumber()
        Dim request As New AddScratchCardRequestInfo With {.intAttendantID = 1, .intStageID = 710, .dtDateIssued = Now, .ntxtNotes = "sold", .nvLocaleID = "en",
            .strOperation = "AddScratchCard", .intNoOfBooks = 2, .nvName = "Bob", .ScratchTypeId = 700, .intOrganisationID = 1, .monTotal = 20, .monBalance = 20,
            .nvScratchCardBooks = Books(), .nvScratchSalesNumber = salesNumber, .nvDocumentList = ""}
        Dim response As AddScratchCardResponseInfo = Soap.Call(GetType(AddScratchCard), "AddScratchCard", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(salesNumber, SaleValue("nv_SalesNumber", response.intSaleID))
        ' COUNT is converted with Convert.ToInt64 because the provider may return it as a type
        ' other than Integer; both books must point at the new sale.
        Assert.Equal(2L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_ScratchCardBook WHERE int_ScratchCardSaleID = @p0", response.intSaleID)))

        ' Fresh books are generated, so only the reused sales number can cause the refusal.
        request.nvScratchCardBooks = Books()
        Dim again As AddScratchCardResponseInfo = Soap.Call(GetType(AddScratchCard), "AddScratchCard", request)
        Assert.Equal("002", again.ErrorCode)
        Assert.Equal("The scratch card sales number is already in use.", again.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Issues a sale of two books, then tries to sell the first of them again.
    ''' </summary>
    <Fact>
    Public Sub IssueScratchCardPermitSellsEachBookOnce()
        ' The series is kept so its first book can be offered again below.
        Dim series = Books()
        Dim id = NewSale(series, 20)
        ' A new sale starts at stage 710 owing its full total of 20.
        Assert.Equal(710, CInt(SaleValue("int_StageID", id)))
        Assert.Equal(20D, CDec(SaleValue("mon_Balance", id)))
        ' Only the first book of the sold series is offered, as a single-book sale costing 10.
        Dim again As IssueScratchCardPermitResponseInfo = Soap.Call(GetType(IssueScratchCardPermit), "IssueScratchCardPermit",
            New IssueScratchCardPermitRequestInfo With {.intAttendantID = 1, .intOrganisationID = 1, .intBookCount = 1, .monSuggestedCost = 10,
            .int_ScratchCardTypeID = 700, .strBookSeries = series.Split(","c)(0), .strNotes = "", .nvLocaleId = "en"})
        ' The book already belongs to a sale, and the service answers "001" with the message
        ' "PermitRenewedByOtherUser".
        Assert.Equal("001", again.ErrorCode)
        Assert.Equal("PermitRenewedByOtherUser", again.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Edits the contact of a sale through the service method named "ds".
    ''' </summary>
    <Fact>
    Public Sub EditViewScratchCardPermitChangesTheContact()
        Dim id = NewSale(Books(), 20)
        ' The sale id comes from NewSale, so the edit targets a sale created through the normal
        ' path.
        Dim response As EditViewScratchCardPermitResponseInfo = Soap.Call(GetType(EditViewScratchCardPermit), "ds", New EditViewScratchCardPermitRequestInfo With {
            .intAttendantID = 1, .intScratchCardSaleID = id, .strContactName = "Carol", .strContactPostCode = "ZZ1 1ZZ", .strNotes = "moved"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("ZZ1 1ZZ", SaleValue("nv_ContactPostCode", id))
    End Sub

    ''' <summary>
    ''' Builds a scratch-card payment for the given sale, claimed stage and payment type. The total
    ''' of 20 matches the sale total used throughout these tests.
    ''' </summary>
    Private Shared Function SalePayment(ByVal id As Integer, ByVal stage As Integer, ByVal type As Integer) As PayScratchCardRequestInfo
        Return New PayScratchCardRequestInfo With {.intScratchCardSaleID = id, .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = stage,
            .ntxtEventNotes = "", .intPaymentTypeID = type, .nvCardNumber = "", .nvCardExpiryMonth = "", .nvCardExpiryYear = "", .nvCardPin = "",
            .nvCardSecurityNumber = "", .nvReceiptNumber = "", .nvChequeNumber = "", .nvContactName = "", .nvPayeeName = "", .nvPayeeAddress = "",
            .nvVoucherSerialNo = "", .nvVoucherPinNo = "", .nvSMSNumber = "", .monTotalCost = 20, .nvLocaleID = "en"}
    End Function

    ''' <summary>
    ''' Pays a new sale in cash, then shows that a second payment claiming the old stage is refused.
    ''' </summary>
    <Fact>
    Public Sub PayScratchCardPaysTheSale()
        Dim id = NewSale(Books(), 20)
        ' Type 1 with stage 710 matches the state NewSale leaves behind.
        Dim response As PayScratchCardResponseInfo = Soap.Call(GetType(PayScratchCard), "PayScratchCard", SalePayment(id, 710, 1))
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(711, CInt(SaleValue("int_StageID", id)))
        Assert.Equal(0D, CDec(SaleValue("mon_Balance", id)))

        ' The sale is now at 711, so a payment that still claims 710 gets "001".
        Dim moved As PayScratchCardResponseInfo = Soap.Call(GetType(PayScratchCard), "PayScratchCard", SalePayment(id, 710, 1))
        Assert.Equal("001", moved.ErrorCode)
    End Sub

    ''' <summary>
    ''' Pays a sale by card through the gateway service, first declined and then approved.
    ''' </summary>
    <Fact>
    Public Sub PayScratchCardPermitByCardIsPaidOnlyWhenTheGatewayApproves()
        Dim id = NewSale(Books(), 20)
        ' Stage 710 matches a new sale; the card, currency and payee fields are those this service
        ' takes.
        Dim request As New PayScratchCardPermitRequestInfo With {.intScratchCardSaleID = id, .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = 710,
            .ntxtEventNotes = "", .intPaymentTypeID = 2, .nvCardNumber = "4111111111111111", .nvCardExpiryMonth = "12", .nvCardExpiryYear = "2030",
            .nvCardPin = "", .nvCardSecurityNumber = "123", .nvReceiptNumber = "", .nvChequeNumber = "", .nvContactName = "", .nvPayeeName = "Ann",
            .nvPayeeAddress = "High St", .nvVoucherSerialNo = "", .nvVoucherPinNo = "", .nvSMSNumber = "", .monTotalCost = 20, .nvCurrencyCode = "GBP",
            .nvCardType = "visa", .nvUserRef = "ref", .nvStartDateMonth = "", .nvStartDateYear = ""}
        Dim declined As PayScratchCardPermitResponseInfo = Soap.Call(GetType(PayScratchCardPermit), "PayScratchCardPermit", request)
        ' This service reports a decline as "2001", and the balance stays at the full 20.
        Assert.Equal("2001", declined.ErrorCode)
        Assert.Equal(20D, CDec(SaleValue("mon_Balance", id)))

        ' The same marker file as in the permit card test makes the gateway approve the next call.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "torriZa-gateway-approve"), "")
        Dim approved As PayScratchCardPermitResponseInfo = Soap.Call(GetType(PayScratchCardPermit), "PayScratchCardPermit", request)
        Assert.Equal("000", approved.ErrorCode)
        Assert.Equal(711, CInt(SaleValue("int_StageID", id)))
        ' The authorisation code is stored on a payment row keyed by object type 'ScratchCardSale'
        ' and the sale id.
        Assert.NotNull(Db.Scalar("SELECT nv_AuthCode FROM tbl_PermitPayment WHERE nv_ObjectType = 'ScratchCardSale' AND int_ObjectID = @p0", id))
    End Sub

    ''' <summary>
    ''' Returns one book of a two-book sale with a refund, then shows that a return claiming the
    ''' wrong stage is refused.
    ''' </summary>
    <Fact>
    Public Sub ReturnScratchCardBooksPutsThemBackInStock()
        Dim id = NewSale(Books(), 20)
        ' MIN picks one particular book of the sale, the one with the lowest id.
        Dim book = CInt(Db.Scalar("SELECT MIN(int_BookID) FROM tbl_ScratchCardBook WHERE int_ScratchCardSaleID = @p0", id))
        Dim request As New ReturnScratchCardBooksRequestInfo With {.intAttendantID = 1, .intScratchCardSaleID = id, .strNotes = "returned", .nvStatus = "Open",
            .nvDesc = "Return", .intStageId = 710, .intNoOfBooksReturned = 1, .nvCollectBooksID = CStr(book), .monRefundAmount = 10, .bitPayment = True}
        Dim response As ReturnScratchCardBooksResponseInfo = Soap.Call(GetType(ReturnScratchCardBooks), "ReturnScratchCardBooks", request)
        Assert.Equal("000", response.ErrorCode)
        ' A returned book no longer points at any sale; the test expects Nothing from the lookup.
        Assert.Null(Db.Scalar("SELECT int_ScratchCardSaleID FROM tbl_ScratchCardBook WHERE int_BookID = @p0", book))
        ' The book count drops from 2 to 1.
        Assert.Equal(1, CInt(SaleValue("int_BookCount", id)))
        ' The refund is stored as a negative payment of the refund amount: 10 refunded gives -10.
        Assert.Equal(-10D, CDec(Db.Scalar("SELECT mon_Amount FROM tbl_PermitPayment WHERE nv_ObjectType = 'ScratchCardSale' AND int_ObjectID = @p0", id)))

        ' The sale is still at 710, so claiming 711 is treated as the sale having moved.
        request.intStageId = 711
        Dim moved As ReturnScratchCardBooksResponseInfo = Soap.Call(GetType(ReturnScratchCardBooks), "ReturnScratchCardBooks", request)
        Assert.Equal("001", moved.ErrorCode)
    End Sub

    ''' <summary>
    ''' Revokes a whole sale by collecting all of its books, then shows that a repeat is refused.
    ''' </summary>
    <Fact>
    Public Sub RevokePermitScratchCardBooksRevokesTheSaleOnce()
        Dim id = NewSale(Books(), 20)
        ' GROUP_CONCAT joins the sale's book ids with commas, e.g. "12,13", which is the form
        ' nvCollectBooksID takes.
        Dim ids = Db.Scalar("SELECT GROUP_CONCAT(int_BookID) FROM tbl_ScratchCardBook WHERE int_ScratchCardSaleID = @p0", id).ToString()
        Dim request As New RevokePermitScratchCardBooksRequestInfo With {.intAttendantID = 1, .intScratchCardSaleID = id, .strNotes = "revoked",
            .nvStatus = "Closed", .nvDesc = "Revoke", .intStageId = 710, .intNoOfBooksReturned = 2, .nvCollectBooksID = ids}
        Dim response As RevokePermitScratchCardBooksResponseInfo = Soap.Call(GetType(RevokePermitScratchCardBooks), "RevokePermitScratchCardBooks", request)
        Assert.Equal("000", response.ErrorCode)
        ' Revoking every book moves the sale from 710 to 713.
        Assert.Equal(713, CInt(SaleValue("int_StageID", id)))

        ' The repeat still claims 710 while the sale is at 713.
        Dim again As RevokePermitScratchCardBooksResponseInfo = Soap.Call(GetType(RevokePermitScratchCardBooks), "RevokePermitScratchCardBooks", request)
        Assert.Equal("001", again.ErrorCode)
    End Sub

    ''' <summary>
    ''' Adds prepay cards with and without a status type, undoes one, and shows that the undo cannot
    ''' be repeated.
    ''' </summary>
    <Fact>
    Public Sub PrePayCardsAreAddedAndUndoneOnce()
        ' The card number is "E" plus a random number, so each run adds a new card.
        Dim added As addPrePayResponseInfo = Soap.Call(GetType(AddPrePayCard), "addPrePayCard", New addPrePayRequestInfo With {.nveCardNumber = "E" & NewNumber(),
            .intOrganisationID = 1, .intStageID = 730, .nvStatusType = 0, .monAmount = 20, .monBalance = 20, .intAttendantID = 1, .strNotes = "new card", .inteCardTypeID = 1,
            .Name = "Ann", .Phone = "0100", .intPaymentTypeID = 1, .dtPaymentDate = Now, .nvLocaleID = "en"})
        Assert.Equal("000", added.ErrorCode)
        ' Adding a card also records its amount as a payment under object type 'PrePayCard'.
        Assert.Equal(20D, CDec(Db.Scalar("SELECT mon_Amount FROM tbl_PermitPayment WHERE nv_ObjectType = 'PrePayCard' AND int_ObjectID = @p0", added.ID)))
        ' A card sent without its status type is added too.
        Assert.Equal("000", CType(Soap.Call(GetType(AddPrePayCard), "addPrePayCard", New addPrePayRequestInfo With {.nveCardNumber = "E" & NewNumber(),
            .intOrganisationID = 1, .intStageID = 730, .monAmount = 5, .monBalance = 5, .intAttendantID = 1, .strNotes = "new card", .inteCardTypeID = 1,
            .Name = "Bo", .Phone = "0100", .intPaymentTypeID = 1, .dtPaymentDate = Now, .nvLocaleID = "en"}), addPrePayResponseInfo).ErrorCode)

        ' The undo targets the first card only; the second card is left as it is.
        Dim request As New UndoPrePaidCardRequestInfo With {.inteCardID = added.ID, .intAttendantID = 1, .strNotes = "undo", .intStageID = 731,
            .strStatus = "Closed", .strDescCol = "UndoPrePaidCard", .nvLocaleID = "en"}
        Dim undone As UndoPrePaidCardResponseInfo = Soap.Call(GetType(UndoPrePaidCard), "UndoPrePaidCard", request)
        Assert.Equal("000", undone.ErrorCode)
        ' Undoing sets the cancelled flag rather than deleting the card row.
        Assert.Equal(1, CInt(Db.Scalar("SELECT bit_Cancelled FROM tbl_PrePayCard WHERE int_eCardID = @p0", added.ID)))
        ' Unlike most services here, this one returns "50000" as the error code and the "001" code
        ' in the message field.
        Dim again As UndoPrePaidCardResponseInfo = Soap.Call(GetType(UndoPrePaidCard), "UndoPrePaidCard", request)
        Assert.Equal("50000", again.ErrorCode)
        Assert.Equal("001", again.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Sends one recharge-card action by method name, reporting success with a response text built
    ''' from that name. The stage passed in is the one the card should move to.
    ''' </summary>
    Private Shared Function CardAction(ByVal method As String, ByVal card As Integer, ByVal stage As Integer) As RechargeCardResponseInfo
        Return Soap.Call(GetType(RechargeCard), method, New RechargeCardRequestInfo With {.intRechargeCardID = card, .intAttendantID = 1, .intStageID = stage,
            .strDescCol = method, .nvLocaleID = "en", .isSuccess = True, .nvInfoCommResponse = method & " ok"})
    End Function

    ''' <summary>
    ''' Follows one recharge card from adding through activation, top-up, payment change,
    ''' deactivation and undo, then shows that an undone card cannot be activated.
    ''' </summary>
    <Fact>
    Public Sub RechargeCardsGoThroughTheirLife()
        ' The card starts at stage 740 with a balance of 30.
        Dim added As RechargeCardResponseInfo = Soap.Call(GetType(RechargeCard), "AddRechargeCard", New RechargeCardRequestInfo With {
            .nvRechargeCardNumber = "RC" & NewNumber(), .intOrganisationID = 1, .intStageID = 740, .monAmount = 30, .monBalance = 30, .intAttendantID = 1,
            .intRechargeCardTypeID = 1, .Name = "Dan", .Phone = "0100", .intPaymentTypeID = 1, .dtPaymentDate = Now, .nvLocaleID = "en", .isSuccess = True})
        Assert.Equal("000", added.ErrorCode)
        Dim card = added.RechargeCardID
        ' Adding a card also creates a payment, whose id comes back here.
        Assert.True(added.PaymentID > 0)

        ' Activation moves the card to 741 and sets its active flag to 1.
        Assert.Equal("000", CardAction("ActivateRechargeCard", card, 741).ErrorCode)
        Assert.Equal(1, CInt(Db.Scalar("SELECT bit_Active FROM tbl_RechargeCard WHERE int_RechargeCardID = @p0", card)))

        ' The top-up request carries only the card, amount, payment type and phone.
        Dim topUp As RechargeCardResponseInfo = Soap.Call(GetType(RechargeCard), "AddRechargeCardTopUp", New RechargeCardRequestInfo With {
            .intRechargeCardID = card, .intAttendantID = 1, .monAmount = 15, .intPaymentTypeID = 1, .Phone = "0200", .nvLocaleID = "en", .isSuccess = True})
        Assert.Equal("000", topUp.ErrorCode)
        ' The top-up adds to the balance: 30 + 15 = 45.
        Assert.Equal(45D, CDec(Db.Scalar("SELECT mon_Balance FROM tbl_RechargeCard WHERE int_RechargeCardID = @p0", card)))

        ' Changing the mode of payment targets the top-up's payment id and switches it to type 3
        ' with a cheque number.
        Dim modified As RechargeCardResponseInfo = Soap.Call(GetType(RechargeCard), "ModifyModeOfPayment", New RechargeCardRequestInfo With {
            .intRechargeCardID = card, .intAttendantID = 1, .intPaymentID = topUp.PaymentID, .intPaymentTypeID = 3, .nvChequeNumber = "CHQ7", .nvLocaleID = "en"})
        Assert.Equal("000", modified.ErrorCode)
        Assert.Equal("CHQ7", Db.Scalar("SELECT nv_ChequeNumber FROM tbl_PermitPayment WHERE int_PaymentID = @p0", topUp.PaymentID))

        ' Deactivation (742) clears the active flag; undo (743) sets the cancelled flag.
        Assert.Equal("000", CardAction("DeActivateRechargeCard", card, 742).ErrorCode)
        Assert.Equal(0, CInt(Db.Scalar("SELECT bit_Active FROM tbl_RechargeCard WHERE int_RechargeCardID = @p0", card)))
        Assert.Equal("000", CardAction("UndoRechargeCard", card, 743).ErrorCode)
        Assert.Equal(1, CInt(Db.Scalar("SELECT bit_Cancelled FROM tbl_RechargeCard WHERE int_RechargeCardID = @p0", card)))

        ' Activating the undone card is refused with "50000" as the code and "001" as the message,
        ' the same pair the prepay undo uses.
        Dim undone As RechargeCardResponseInfo = CardAction("ActivateRechargeCard", card, 741)
        Assert.Equal("50000", undone.ErrorCode)
        Assert.Equal("001", undone.ErrorMessage)
    End Sub

    ''' <summary>
    ''' Inserts a flagged card created inside a two-day window and checks that the reset clears its
    ''' flag.
    ''' </summary>
    <Fact>
    Public Sub ResetNotWhiteListedCardsResetsTheCardsOfThePeriod()
        ' The card is inserted directly, already flagged not white-listed and dated inside the
        ' window searched below.
        Dim card = Db.Insert("INSERT INTO tbl_RechargeCard (nv_CardNumber, int_OrganisationID, int_StageID, bit_NotWhiteListed, dt_Created) VALUES (@p0, 1, 741, 1, @p1)",
            "RC" & NewNumber(), New Date(2001, 2, 3))
        Dim response As RechargeCardResponseInfo = Soap.Call(GetType(RechargeCard), "ResetNotWhiteListedCards", New ResetNotWhiteListedRequestInfo With {
            .intAttendantID = 1, .dtFrom = New Date(2001, 2, 3), .dtTo = New Date(2001, 2, 4), .nvLocaleID = "en"})
        Assert.Equal("000", response.ErrorCode)
        ' The message counts the cards reset, so it reads 1 only if this is the sole flagged card
        ' created in that window.
        Assert.Equal("1 recharge card(s) reset", response.ErrorMessage)
        Assert.Equal(0, CInt(Db.Scalar("SELECT bit_NotWhiteListed FROM tbl_RechargeCard WHERE int_RechargeCardID = @p0", card)))
    End Sub

End Class
