Imports torriZa

''' <summary>TMA 2004 actions, vehicle removal and the pound, handhelds, maps and messages, reports and the PMS feed.</summary>
Public Class MiscTests

    ' Stages seeded by db/40_misc.sql: tickets 400 NTO -> 401 keeper enquiry -> 402 keeper found -> 400; 400/402 -> 403
    ' re-issued; 404 charge certificate -> 405 debt -> 406 warrant -> 407 bailiff; 409 written off (finish).
    ' Removal stages (tbl_Ticket.int_ClampRemStageID): 420 marked -> 421 en route -> 422 received -> 423 accepted
    ' -> 424 released / 425 disposed; 420..422 -> 426 cancelled; 420/421 -> 427 moved.
    Private Shared Function NewTicket(ByVal stage As Integer, Optional ByVal amount As Decimal = 70D, Optional ByVal balance As Decimal = 70D,
                                      Optional ByVal removal As Object = Nothing) As Long
        ' Creates a ticket for organisation 1. Its PCN number is "MI" plus twelve hex digits of a
        ' new GUID, unique per call. Amount and balance both default to 70, so a ticket is unpaid
        ' unless a caller lowers the balance: balance 0 reads as paid and 30 as part paid, as the
        ' re-issue test shows.
        Return Db.Insert("INSERT INTO tbl_Ticket (nv_PCNNumber, int_OrganisationID, int_StageID, mon_Amount, mon_Balance, int_ClampRemStageID) VALUES (@p0, 1, @p1, @p2, @p3, @p4)",
            "MI" & Guid.NewGuid().ToString("N").Substring(0, 12), stage, amount, balance, removal)
    End Function

    Private Shared Function Col(ByVal ticket As Long, ByVal column As String) As Object
        ' Reads one column of the ticket. The column name is joined into the SQL text, so callers
        ' pass only fixed column names.
        Return Db.Scalar("SELECT " & column & " FROM tbl_Ticket WHERE int_TicketID = @p0", ticket)
    End Function

    ' The ticket's current owner (contact of category 1, db/10_tickets.sql).
    Private Shared Function Owner(ByVal ticket As Long, ByVal column As String) As Object
        ' The filter on bit_Current = 1 reads only the owner now in force. The refused-ticket test
        ' expects null when there is none.
        Return Db.Scalar("SELECT " & column & " FROM tbl_Contact WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0 AND int_ContactCategoryID = 1 AND bit_Current = 1", ticket)
    End Function

    Private Shared Function LastStatus(ByVal ticket As Long) As String
        ' Newest event first by id, so LIMIT 1 gives the latest status on the ticket.
        Return CStr(Db.Scalar("SELECT nv_Status FROM tbl_Event WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0 ORDER BY int_EventID DESC LIMIT 1", ticket))
    End Function

    ' ---- TMA 2004 actions ----

    <Fact>
    Public Sub ChangeOwnerAddressRecordsTheNewOwnerAndTheOldDetails()
        Dim ticket = NewTicket(400)
        ' The web method is called by the name "cn", as it stands. The request carries the new
        ' owner and the old details together.
        Dim response As ChangeOwnerAddressTMA2004ResponseInfo = Soap.Call(GetType(ChangeOwnerAddressTMA2004), "cn", New ChangeOwnerAddressTMA2004RequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 400, .dtEventDateTime = Now, .strNotes = "New keeper",
            .strNewName = "Ann Owner", .strNewAddress1 = "1 Main St", .strNewPostcode = "AB1 2CD", .strOldDetails = "Old Owner, 9 Back Lane"})
        Assert.Equal("000", response.ErrorCode)
        ' On success, the message is the text of the ticket's stage, here for stage 400.
        Assert.Equal("NTO served (TMA 2004)", response.ErrorMessage)
        Assert.Equal("Ann Owner", Owner(ticket, "nv_ContactName"))
        Assert.Equal("AB1 2CD", Owner(ticket, "nv_PostCode"))
        ' The old details become the event description, with the prefix "Previous details: ".
        Assert.Equal("Previous details: Old Owner, 9 Back Lane", Db.Scalar("SELECT nv_Desc FROM tbl_Event WHERE int_ObjectID = @p0 AND nv_ObjectType = 'Ticket'", ticket))
    End Sub

    <Fact>
    Public Sub ChangeOwnerAddressCCTVBusLaneRecordsTheNewOwner()
        Dim ticket = NewTicket(400)
        ' The method name "cu" is used as it stands, and the request carries only a name and the
        ' first address line.
        Dim response As ChangeOwnerAddressCCTVBusLaneTMA2004ResponseInfo = Soap.Call(GetType(ChangeOwnerAddressCCTVBusLaneTMA2004), "cu",
            New ChangeOwnerAddressCCTVBusLaneTMA2004RequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 400,
            .dtEventDateTime = Now, .strNewName = "Bus Lane Owner", .strNewAddress1 = "2 Bus Rd"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Bus Lane Owner", Owner(ticket, "nv_ContactName"))
        ' The latest event status names the CCTV bus lane variant.
        Assert.Equal("Owner address changed (CCTV bus lane)", LastStatus(ticket))
    End Sub

    <Fact>
    Public Sub ChangeOwnerAddressCCTVMovingContraventionRecordsTheNewOwner()
        Dim ticket = NewTicket(400)
        ' The method name "du" is used as it stands; the new country is written to the owner's
        ' nv_Country.
        Dim response As ChangeOwnerAddressCCTVMovingContraTMA2004ResponseInfo = Soap.Call(GetType(ChangeOwnerAddressCCTVMovingContraTMA2004), "du",
            New ChangeOwnerAddressCCTVMovingContraTMA2004RequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 400,
            .dtEventDateTime = Now, .strNewName = "Moving Owner", .strNewCountry = "UK"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Moving Owner", Owner(ticket, "nv_ContactName"))
        Assert.Equal("UK", Owner(ticket, "nv_Country"))
    End Sub

    <Fact>
    Public Sub ChangeOwnerAddressCCTVParkingEnforcementRecordsTheNewOwner()
        Dim ticket = NewTicket(400)
        ' Only the second address line is set, and the query below checks that it lands in
        ' nv_Address2.
        Dim response As ChangeOwnerAddressCCTVParkingEnforcementTMA2004ResponseInfo = Soap.Call(GetType(ChangeOwnerAddressCCTVParkingEnforcementTMA2004),
            "ChangeOwnerAddressCCTVParkingEnforcementTMA2004", New ChangeOwnerAddressCCTVParkingEnforcementTMA2004RequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 400, .dtEventDateTime = Now, .strNewName = "Parking Owner", .strNewAddress2 = "Flat 3"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Flat 3", Owner(ticket, "nv_Address2"))
    End Sub

    <Fact>
    Public Sub ChangeOwnerAddressPCNNotServedRecordsTheNewOwner()
        ' The ticket and request both use stage 408, which the stage note above does not list.
        Dim ticket = NewTicket(408)
        Dim response As ChangeOwnerAddressPCNNotServedTMA2004ResponseInfo = Soap.Call(GetType(ChangeOwnerAddressPCNNotServedTMA2004),
            "ChangeOwnerAddressPCNNotServedTMA2004", New ChangeOwnerAddressPCNNotServedTMA2004RequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 408, .dtEventDateTime = Now, .strNewName = "Unserved Owner"})
        Assert.Equal("000", response.ErrorCode)
        ' The message is the text of stage 408.
        Assert.Equal("PCN not served (TMA 2004)", response.ErrorMessage)
        Assert.Equal("Unserved Owner", Owner(ticket, "nv_ContactName"))
    End Sub

    <Fact>
    Public Sub ChangeOwnerAddressRefusesCancelledAndMovedTickets()
        Dim cancelled = NewTicket(400)
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", cancelled)
        ' strOldDetails is empty. The same request object is reused for the second call, with only
        ' the ticket id changed.
        Dim request As New ChangeOwnerAddressTMA2004RequestInfo With {.intTicketID = CInt(cancelled), .intAttendantID = 1, .intStageID = 400,
            .dtEventDateTime = Now, .strNewName = "X", .strOldDetails = ""}
        Dim response As ChangeOwnerAddressTMA2004ResponseInfo = Soap.Call(GetType(ChangeOwnerAddressTMA2004), "cn", request)
        ' A cancelled ticket is refused with "002" before any stage check, and the message says
        ' another user cancelled it.
        Assert.Equal("002", response.ErrorCode)
        Assert.StartsWith("this PVT has been cancelled by another user", response.ErrorMessage)

        ' A ticket at 401 while the request claims 400 gets "001", as moved by another user.
        request.intTicketID = CInt(NewTicket(401))
        response = Soap.Call(GetType(ChangeOwnerAddressTMA2004), "cn", request)
        Assert.Equal("001", response.ErrorCode)
        Assert.StartsWith("This action is not now permitted on this PVT as another user has moved it", response.ErrorMessage)
        ' The refused call wrote no owner for the moved ticket.
        Assert.Null(Owner(request.intTicketID, "nv_ContactName"))
    End Sub

    <Fact>
    Public Sub ProcessDVLAVQ5RecordsTheKeeperAndVehicle()
        Dim ticket = NewTicket(401)
        Dim response As ProcessDVLAVQ5TMA2004ResponseInfo = Soap.Call(GetType(ProcessDVLAVQ5TMA2004), "ProcessDVLAVQ5TMA2004", New ProcessDVLAVQ5TMA2004RequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 401, .dtEventDateTime = Now, .strNewName = "Keeper K",
            .strNewAddress1 = "5 Keeper Way", .strMake = "Ford", .strModel = "Focus", .strColour = "Blue"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Keeper details received (TMA 2004)", response.ErrorMessage)
        ' Keeper details move the ticket from 401 (keeper enquiry) to 402 (keeper found), per the
        ' seeded stages, and write the vehicle model on the ticket itself.
        Assert.Equal(402, CInt(Col(ticket, "int_StageID")))
        Assert.Equal("Keeper K", Owner(ticket, "nv_ContactName"))
        Assert.Equal("Focus", Col(ticket, "nv_Model"))
    End Sub

    Private Shared Function ReIssue(ByVal ticket As Long, ByVal stage As Integer) As ReIssuePCNTMA2004ResponseInfo
        ' Shared re-issue request. Only the ticket and the stage the caller claims vary, so the
        ' same call can be tried on paid and part-paid tickets.
        Return Soap.Call(GetType(ReIssuePCNTMA2004), "ReIssuePCNTMA2004", New ReIssuePCNTMA2004RequestInfo With {.intTicketID = CInt(ticket),
            .intAttendantID = 1, .intStageID = stage, .dtEventDateTime = Now, .strNotes = "Re-issued", .strOwnerName = "New Keeper",
            .strOwnerAddress1 = "7 New St", .strOwnerPostcode = "ZZ1 1ZZ", .intCategoryID = 1, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub ReIssuePCNMovesTheTicketWithItsNewOwner()
        Dim ticket = NewTicket(402)
        Dim response = ReIssue(ticket, 402)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("PCN re-issued (TMA 2004)", response.ErrorMessage)
        ' 402 moves to 403 (re-issued), per the seeded stages. The new owner's postcode and the
        ' notes are stored.
        Assert.Equal(403, CInt(Col(ticket, "int_StageID")))
        Assert.Equal("ZZ1 1ZZ", Owner(ticket, "nv_PostCode"))
        Assert.Equal("Re-issued", Db.Scalar("SELECT nt_Notes FROM tbl_Notes WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket))
    End Sub

    <Fact>
    Public Sub ReIssuePCNRefusesPaidAndPartPaidTickets()
        ' Balance 0 against amount 70 is refused as paid, with "002".
        Dim paid = ReIssue(NewTicket(400, 70D, 0D), 400)
        Assert.Equal("002", paid.ErrorCode)
        Assert.StartsWith("This action is not now permitted on this PVT as it has been marked as 'paid'.", paid.ErrorMessage)
        ' Balance 30 against amount 70 means payments exist, so the call is refused with "003" and
        ' the ticket stays at 400.
        Dim partPaid = NewTicket(400, 70D, 30D)
        Dim response = ReIssue(partPaid, 400)
        Assert.Equal("003", response.ErrorCode)
        Assert.StartsWith("This action is not permitted on this PVT as payments exist", response.ErrorMessage)
        Assert.Equal(400, CInt(Col(partPaid, "int_StageID")))
    End Sub

    <Fact>
    Public Sub ResubmitToLicensingAuthorityAssignsTheTicket()
        Dim ticket = NewTicket(400)
        Dim response As ResubmitToLicensingAuthorityTMA2004ResponseInfo = Soap.Call(GetType(ResubmitToLicensingAuthorityTMA2004), "ResubmitToLicensingAuthorityTMA2004",
            New ResubmitToLicensingAuthorityTMA2004RequestInfo With {.intTicketID = CInt(ticket), .intAttendantId = 1, .intStageID = 400,
            .intUserAssignedTo = 1, .dtEventDateTime = Now, .strNotes = "VQ4 sent"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Keeper enquiry with licensing authority (TMA 2004)", response.ErrorMessage)
        ' 400 (NTO) moves to 401 (keeper enquiry), and int_AssignedTo takes intUserAssignedTo.
        Assert.Equal(401, CInt(Col(ticket, "int_StageID")))
        Assert.Equal(1, CInt(Col(ticket, "int_AssignedTo")))
    End Sub

    <Fact>
    Public Sub ReturnToNTOSetsTheOwnerAndAddsTheCharge()
        Dim ticket = NewTicket(402)
        Dim response As ReturnToNTOTMA2004ResponseInfo = Soap.Call(GetType(ReturnToNTOTMA2004), "ReturnToNTOTMA2004", New ReturnToNTOTMA2004RequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantId = 1, .intStageID = 402, .dtEventDateTime = Now, .strNotes = "Back to NTO",
            .nvOwnerName = "Nora Owner", .nvOwnerAddress1 = "3 Lane", .nvOwnerAddress2 = "", .nvOwnerAddress3 = "", .nvOwnerAddress4 = "",
            .nvOwnerAddress5 = "", .nvOwnerPostCode = "NT1 0AA", .nvOwnerCountry = "", .monAdditionalCharge = 15D})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("NTO served (TMA 2004)", response.ErrorMessage)
        Assert.Equal("Nora Owner", Owner(ticket, "nv_ContactName"))
        ' Balance 70 plus the additional charge of 15 gives 85.
        Assert.Equal(85D, CDec(Col(ticket, "mon_Balance")))
    End Sub

    <Fact>
    Public Sub MarkBailiffInstructionReadyRecordsTheBailiff()
        Dim ticket = NewTicket(406)
        Dim response As MarkBailiffInstructionReadyTMA2004ResponseInfo = Soap.Call(GetType(MarkBailiffInstructionReadyTMA2004), "MarkBailiffInstructionReadyTMA2004",
            New MarkBailiffInstructionReadyTMA2004RequestInfo With {.intTicketID = CInt(ticket), .intAttendantId = 1, .intStageID = 406,
            .intBailiffID = 7, .dtEventDateTime = Now, .strNotes = "Instruct"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Bailiff instruction ready (TMA 2004)", response.ErrorMessage)
        ' intBailiffID is written to the ticket's int_BailiffID.
        Assert.Equal(7, CInt(Col(ticket, "int_BailiffID")))
    End Sub

    Private Shared Function Debt(ByVal ticket As Long, ByVal stage As Integer) As DebtRegistrationConfirmedTMA2004ResponseInfo
        ' Debt confirmation with a stage chosen by the caller, so the refusal tests can claim a
        ' stage the ticket is not at.
        Return Soap.Call(GetType(DebtRegistrationConfirmedTMA2004), "DebtRegistrationConfirmedTMA2004", New DebtRegistrationConfirmedTMA2004RequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantId = 1, .intStageID = stage, .dtEventDateTime = Now, .strNotes = "TEC confirmed", .nvDesc = "TEC"})
    End Function

    <Fact>
    Public Sub DebtRegistrationConfirmedMovesTheTicket()
        Dim ticket = NewTicket(404)
        Dim response = Debt(ticket, 404)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Debt registered (TMA 2004)", response.ErrorMessage)
        ' 404 (charge certificate) moves to 405 (debt). The event status is fixed text, not the
        ' request's nvDesc.
        Assert.Equal(405, CInt(Col(ticket, "int_StageID")))
        Assert.Equal("Debt registration confirmed", LastStatus(ticket))
    End Sub

    <Fact>
    Public Sub WarrantRequestConfirmedMovesTheTicket()
        Dim ticket = NewTicket(405)
        Dim response As WarrantRequestConfirmedTMA2004ResponseInfo = Soap.Call(GetType(WarrantRequestConfirmedTMA2004), "WarrantRequestConfirmedTMA2004",
            New WarrantRequestConfirmedTMA2004RequestInfo With {.intTicketID = CInt(ticket), .intAttendantId = 1, .intStageID = 405,
            .dtEventDateTime = Now, .nvStatus = "Warrant granted"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Warrant issued (TMA 2004)", response.ErrorMessage)
        ' Here the request's nvStatus does become the latest event status.
        Assert.Equal("Warrant granted", LastStatus(ticket))
    End Sub

    <Fact>
    Public Sub TmaActionsRefuseCancelledMovedAndDisallowedTickets()
        Dim cancelled = NewTicket(404)
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", cancelled)
        ' For this action, a cancelled ticket gets "001", unlike the "002" from
        ' ChangeOwnerAddress.
        Dim response = Debt(cancelled, 404)
        Assert.Equal("001", response.ErrorCode)
        Assert.StartsWith("this PVT has been cancelled by another user", response.ErrorMessage)

        ' A ticket at 405 while the request claims 404 is refused with "002", with a message about
        ' the current stage.
        response = Debt(NewTicket(405), 404)
        Assert.Equal("002", response.ErrorCode)
        Assert.StartsWith("This action can not be performed for this ticket as current stage", response.ErrorMessage)

        ' 409 (written off) is a finish stage. Even though the request's stage matches, the action
        ' is refused with "100" and the ticket stays at 409.
        Dim writtenOff = NewTicket(409)
        response = Debt(writtenOff, 409)
        Assert.Equal("100", response.ErrorCode)
        Assert.StartsWith("This operation is not permitted on this PVT", response.ErrorMessage)
        Assert.Equal(409, CInt(Col(writtenOff, "int_StageID")))
    End Sub

    ' ---- Handhelds, maps and messages ----

    <Fact>
    Public Sub HandheldQueryNamesTheIdsSent()
        ' The shipped reference rows alone.
        Dim response As HHQueryWSResponse = Soap.Call(GetType(HHQueryWS), "getDataForHandheld", New HHQueryWSRequest With {.countryID = 1,
            .categoryID = 1, .typeID = 1, .locationID = 1, .attendantID = 1})
        ' Each id of 1 is resolved to the name of a shipped reference row: country, vehicle type,
        ' permit zone, location and attendant.
        Assert.Equal("Success", response.statusMessage)
        Assert.Equal("United Kingdom", response.country)
        Assert.Equal("Car", response.type)
        Assert.Equal("Zone A", response.permitZone)
        Assert.Equal("High Street", response.locationName)
        Assert.Equal("Administrator", response.attendantName)
        ' An id of -1 matches no country row, and the failure text starts with the service's name.
        Dim unknown As HHQueryWSResponse = Soap.Call(GetType(HHQueryWS), "getDataForHandheld", New HHQueryWSRequest With {.countryID = -1, .attendantID = 1})
        Assert.StartsWith("HHQueryWS Failure: ", unknown.statusMessage)
    End Sub

    <Fact>
    Public Sub TicketRangeAllocationIsValidOnlyForTheAllocatedHandheldAndUser()
        ' A random handheld id keeps the allocation row unique to this run.
        Dim handheld = "HH" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Allocates numbers 1000 to 1999 to the handheld and attendant 1. The requests below name
        ' the attendant by the login 'admin', and the result depends on that login belonging to
        ' attendant 1.
        Db.Insert("INSERT INTO tbl_TicketRangeAllocation (int_OrganisationID, nv_HandheldID, int_AttendantID, nv_StartNumber, nv_EndNumber) VALUES (1, @p0, 1, '1000', '1999')", handheld)
        Dim valid As ValidateTicketRangeResponse = Soap.Call(GetType(HHQueryWS), "ValidateTicketRangeAllocation",
            New ValidateTicketRangeRequest With {.Handheld = handheld, .Attendant = "admin", .OrganisationId = 1})
        Assert.Equal("Success", valid.Valid)
        ' Same attendant with a handheld id that has no allocation gives "Fail".
        Dim other As ValidateTicketRangeResponse = Soap.Call(GetType(HHQueryWS), "ValidateTicketRangeAllocation",
            New ValidateTicketRangeRequest With {.Handheld = handheld & "X", .Attendant = "admin", .OrganisationId = 1})
        Assert.Equal("Fail", other.Valid)
    End Sub

    <Fact>
    Public Sub HandheldGetsTheOpenPVTsOfARegistration()
        ' A random registration, so only this test's tickets match the lookup.
        Dim reg = "R" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
        ' Balance 35 of 70: the ticket is still open and can be paid, and the reported amount is
        ' the balance.
        Dim open = NewTicket(400, 70D, 35D)
        Dim cancelled = NewTicket(400)
        ' Both tickets get the registration and an issue time of now; only then is the second one
        ' cancelled.
        Db.Scalar("UPDATE tbl_Ticket SET nv_VRM = @p0, dt_Issued = NOW() WHERE int_TicketID IN (@p1, @p2)", reg, open, cancelled)
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", cancelled)
        ' With IncludeClosed set to False, the cancelled ticket is left out.
        Dim request As New HHGetPVTsRequest With {.plateNumber = reg, .IncludeClosed = False, .locale = "en", .operation = "HH"}
        Dim response As HHGetPVTsResponse = Soap.Call(GetType(HHgetPVTData), "HHgetPVTsByReg", request)
        Assert.Equal("000", response.ResponseCode)
        Assert.Equal(1, response.HHPVTList.Count)
        ' The stage is reported by its text rather than its number.
        Assert.Equal("NTO served (TMA 2004)", response.HHPVTList(0).stage)
        Assert.Equal(35D, response.HHPVTList(0).amount)
        Assert.True(response.HHPVTList(0).canBePaid)
        ' With closed tickets included, both come back; the same request object is reused.
        request.IncludeClosed = True
        response = Soap.Call(GetType(HHgetPVTData), "HHgetPVTsByReg", request)
        Assert.Equal(2, response.HHPVTList.Count)
    End Sub

    <Fact>
    Public Sub ImportBeatXMLAddsStreetPointsToTheBeat()
        ' A random group name, so the count below covers only this test's points.
        Dim group = "Group " & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Both calls use the same group and beat name, and the count of 2 across the join shows
        ' each street was added as a point.
        For Each street In {"North Rd", "South Rd"}
            Dim response As ImportBeatXMLResponseInfo = Soap.Call(GetType(ImportBeatXML), "ImportBeatXML", New ImportBeatXMLRequestInfo With {
                .nvBeatGroup = group, .nvBeatName = "Beat 1", .nvBeatStreet = street, .FloatLat = 51.5, .FloatLong = -0.12})
            Assert.Equal("000", response.ErrorCode)
            Assert.Equal("Beat XML Imported Successfully.", response.ErrorMessage)
        Next
        Assert.Equal(2L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_BeatPoint p JOIN tbl_Beat b ON b.int_BeatID = p.int_BeatID WHERE b.nv_BeatGroup = @p0", group)))

        ' An empty beat name is refused with "110".
        Dim unnamed As ImportBeatXMLResponseInfo = Soap.Call(GetType(ImportBeatXML), "ImportBeatXML", New ImportBeatXMLRequestInfo With {
            .nvBeatGroup = group, .nvBeatName = "", .nvBeatStreet = "West Rd"})
        Assert.Equal("110", unnamed.ErrorCode)
        Assert.Equal("A beat needs a name", unnamed.ErrorMessage)
    End Sub

    <Fact>
    Public Sub AddTextMessageReachesEachRecipientOrNoneExists()
        ' A second attendant with a unique login; its new id joins the recipient list.
        Dim second = Db.Insert("INSERT INTO tbl_Attendant (nv_OrganisationIDs, int_GroupID, nv_AttendantName, nv_LoginPrintID) VALUES ('1', 1, 'Walt Warden', @p0)",
            "walt" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Dim text = "Check bay " & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' Recipients are sent as comma-separated ids with a space after the comma, "1, <id>", and
        ' each one gets its own recipient row.
        Dim response As AddTextMessageResponseInfo = Soap.Call(GetType(AddTextMessage), "AddTextMessage", New AddTextMessageRequestInfo With {
            .nvMessageText = text, .nvFormat = "Text", .bitDirection = True, .nvMessageType = "Info", .intAttendantID = 1,
            .nvMessageSendTo = "1, " & second, .nvLocaleID = "en-GB"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(2L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_MessageRecipient r JOIN tbl_Message m ON m.int_MessageID = r.int_MessageID WHERE m.nv_MessageText = @p0", text)))

        ' An id of "0" matches no attendant, and the call answers "001" with the message key
        ' 'PCNCancelled', as it stands.
        Dim nobody As AddTextMessageResponseInfo = Soap.Call(GetType(AddTextMessage), "AddTextMessage", New AddTextMessageRequestInfo With {
            .nvMessageText = "To nobody", .intAttendantID = 1, .nvMessageSendTo = "0", .nvLocaleID = "en-GB"})
        Assert.Equal("001", nobody.ErrorCode)
        Assert.Equal("PCNCancelled", nobody.ErrorMessage)
    End Sub

    ' ---- Vehicle removal and the pound ----

    Private Shared Function MarkForRemoval(ByVal ticket As Long, ByVal stage As Integer, Optional ByVal pound As Integer = 1) As VehicleMarkedForRemovalResponseInfo
        ' Marks a ticket for removal with a charge of 150. The pound defaults to 1 but can be
        ' overridden to try one that does not exist.
        Return Soap.Call(GetType(VehicleMarkedForRemoval), "VehicleMarkedForRemoval", New VehicleMarkedForRemovalRequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = stage, .dtEventDateTime = Now, .strNotes = "Tow it",
            .monAdditionalCharge = 150D, .nvVSRCode = "V1", .intAssignedPound = pound, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub VehicleMarkedForRemovalStartsTheRemovalWithItsCharge()
        Dim ticket = NewTicket(400)
        Dim response = MarkForRemoval(ticket, 400)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Marked for removal", response.ErrorMessage)
        ' Removal stage 420 means marked, per the seeded removal stages.
        Assert.Equal(420, CInt(Col(ticket, "int_ClampRemStageID")))
        ' Balance 70 plus the removal charge of 150 gives 220.
        Assert.Equal(220D, CDec(Col(ticket, "mon_Balance")))
        Assert.Equal(1, CInt(Db.Scalar("SELECT int_PoundID FROM tbl_VehicleRemoval WHERE int_TicketID = @p0", ticket)))
    End Sub

    <Fact>
    Public Sub VehicleMarkedForRemovalRefusesMovedMarkedAndUnknownPound()
        ' A ticket at 401 while the request claims 400 is refused with "002".
        Dim moved = MarkForRemoval(NewTicket(401), 400)
        Assert.Equal("002", moved.ErrorCode)
        Assert.Equal("WSFinishStateMovedState", moved.ErrorMessage)
        ' A ticket already at removal stage 421 gets "003", because its removal stage does not
        ' match.
        Dim marked = MarkForRemoval(NewTicket(400, removal:=421), 400)
        Assert.Equal("003", marked.ErrorCode)
        Assert.Equal("RemovalStageNotMatching", marked.ErrorMessage)
        ' The unknown pound 99999 gets "001", a different code from the stage checks above.
        Dim noPound = MarkForRemoval(NewTicket(400), 400, 99999)
        Assert.Equal("001", noPound.ErrorCode)
        Assert.Equal("The pound assigned does not exist", noPound.ErrorMessage)
    End Sub

    Private Shared Function Removed(ByVal ticket As Long) As VehicleRemovedResponseInfo
        ' This request carries no intStageID. It adds a charge of 20 and reassigns the removal to
        ' pound 2.
        Return Soap.Call(GetType(VehicleRemoved), "VehicleRemoveAndEnroute", New VehicleRemovedRequestInfo With {.intTicketID = CInt(ticket),
            .intAttendantID = 1, .dtEventDateTime = Now, .strNotes = "On the truck", .monAdditionalCharge = 20D, .intAssignedPound = 2, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub VehicleRemovedIsEnRouteOnlyWhenMarked()
        Dim ticket = NewTicket(400, removal:=420)
        Dim response = Removed(ticket)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Removed, en route to pound", response.ErrorMessage)
        ' The removal row now points at pound 2.
        Assert.Equal(2, CInt(Db.Scalar("SELECT int_PoundID FROM tbl_VehicleRemoval WHERE int_TicketID = @p0", ticket)))
        ' Here the charge goes on the amount, not the balance: 70 plus 20 gives 90.
        Assert.Equal(90D, CDec(Col(ticket, "mon_Amount")))

        ' After the first call the removal stage is no longer 420, so the second call is refused
        ' with "001".
        Dim again = Removed(ticket)
        Assert.Equal("001", again.ErrorCode)
        Assert.Equal("WSFinishStateMovedState", again.ErrorMessage)
    End Sub

    Private Shared Function Received(ByVal ticket As Long) As VehicleReceivedResponseInfo
        Return Soap.Call(GetType(VehicleReceived), "Received", New VehicleReceivedRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1,
            .intStageID = 400, .dtEventDateTime = Now, .strNotes = "At the gate", .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub VehicleReceivedAtThePoundOnceAndFromEnRouteOnly()
        Dim ticket = NewTicket(400, removal:=421)
        Dim response = Received(ticket)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Received at pound", response.ErrorMessage)
        Assert.Equal("Vehicle received at pound", LastStatus(ticket))
        ' A second receive on the same ticket is answered with its own message key.
        Assert.Equal("WSVehicleMarkedReceivedAtPound", Received(ticket).ErrorMessage)
        ' From 420 (marked, not yet en route), receiving is refused with "001".
        Dim notEnRoute = Received(NewTicket(400, removal:=420))
        Assert.Equal("001", notEnRoute.ErrorCode)
        Assert.Equal("WSACtionNotPermEnRouteToPound", notEnRoute.ErrorMessage)
    End Sub

    Private Shared Function Accept(ByVal ticket As Long, ByVal bay As String, Optional ByVal nextStage As Integer = 0) As VehicleAcceptedAtPoundResponseInfo
        ' bitSaveStageID is True only when a next stage is given, so with the default of 0 the
        ' ticket's own stage is left alone.
        Return Soap.Call(GetType(VehicleAcceptedAtPound), "VehicleAcceptedAtPound", New VehicleAcceptedAtPoundRequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantId = 1, .intStageID = 400, .intNextStageID = nextStage, .bitSaveStageID = nextStage <> 0,
            .dtEventDateTime = Now, .strNotes = "Parked", .intPoundID = 1, .nvBayNumber = bay, .nvLocaleID = "en-GB", .nvOperation = "Accept"})
    End Function

    <Fact>
    Public Sub VehicleAcceptedAtPoundTakesABayAndMayMoveTheTicket()
        Dim bay = "A" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim ticket = NewTicket(400, removal:=422)
        ' Accepting from 422 (received) stores the bay and moves the ticket to 401.
        Dim response = Accept(ticket, bay, 401)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Accepted at pound", response.ErrorMessage)
        Assert.Equal(401, CInt(Col(ticket, "int_StageID")))
        Assert.Equal(bay, Db.Scalar("SELECT nv_BayNumber FROM tbl_VehicleRemoval WHERE int_TicketID = @p0", ticket))
    End Sub

    <Fact>
    Public Sub VehicleAcceptedAtPoundRefusesTakenBaysRepeatsAndWrongStages()
        Dim bay = "B" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' The first accept takes the bay.
        Assert.Equal("000", Accept(NewTicket(400, removal:=422), bay).ErrorCode)
        ' The same bay for another received vehicle is refused with "111".
        Dim taken = Accept(NewTicket(400, removal:=422), bay)
        Assert.Equal("111", taken.ErrorCode)
        Assert.Equal("PoundBayOccupied", taken.ErrorMessage)
        ' Removal stage 423 (already accepted) gets "112". The suffixes on the bay keep it free,
        ' so only the stage can cause the refusal.
        Dim already = Accept(NewTicket(400, removal:=423), bay & "2")
        Assert.Equal("112", already.ErrorCode)
        Assert.Equal("VehicleAlreadyInPound", already.ErrorMessage)
        ' At 421 the vehicle is en route but not yet received, so the call is refused with "002".
        Dim notReceived = Accept(NewTicket(400, removal:=421), bay & "3")
        Assert.Equal("002", notReceived.ErrorCode)
        Assert.Equal("The vehicle has not been received at the pound", notReceived.ErrorMessage)
        ' A move from 400 to 405 is not allowed and gets "100".
        Dim notAllowed = Accept(NewTicket(400, removal:=422), bay & "4", 405)
        Assert.Equal("100", notAllowed.ErrorCode)
        Assert.Equal("WSPCNMovedToAnotherStage", notAllowed.ErrorMessage)
        ' A ticket at 401 while the request claims 400 gets "001".
        Dim moved = Accept(NewTicket(401, removal:=422), bay & "5")
        Assert.Equal("001", moved.ErrorCode)
        Assert.Equal("ActionNotPermitted", moved.ErrorMessage)
    End Sub

    Private Shared Function Release(ByVal ticket As Long) As VehicleReleasedFromPoundResponseInfo
        Return Soap.Call(GetType(VehicleReleasedFromPound), "VehicleReleasedFromPound", New VehicleReleasedFromPoundRequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantId = 1, .intStageID = 400, .dtEventDateTime = Now, .strNotes = "Owner collected", .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub VehicleReleasedFromPoundOnlyFromThePound()
        Dim ticket = NewTicket(400, removal:=423)
        Dim response = Release(ticket)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Released from pound", response.ErrorMessage)
        ' 423 (accepted) moves to 424 (released).
        Assert.Equal(424, CInt(Col(ticket, "int_ClampRemStageID")))
        ' Releasing again from 424 is refused with "002".
        Dim again = Release(ticket)
        Assert.Equal("002", again.ErrorCode)
        Assert.Equal("The vehicle is not in the pound", again.ErrorMessage)
    End Sub

    <Fact>
    Public Sub VehicleMovedToAnotherLocationFirstTimeOrFromRemoval()
        Dim ticket = NewTicket(400)
        Dim request As New VehicleMovedToAnotherLocationRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 400,
            .dtEventDateTime = Now, .strNotes = "Moved round the corner", .monAdditionalCharge = 40D, .bitFirstTime = True, .nvLocaleID = "en-GB"}
        Dim response As VehicleMovedToAnotherLocationResponseInfo = Soap.Call(GetType(VehicleMovedToAnotherLocation), "VehicleMovedToAnotherLocation", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Moved to another location", response.ErrorMessage)
        ' The first move adds 40 to the amount: 70 plus 40 gives 110.
        Assert.Equal(110D, CDec(Col(ticket, "mon_Amount")))

        ' The same request is reused, now not a first move and for a vehicle at 423 (accepted); it
        ' is refused with "001".
        request.intTicketID = CInt(NewTicket(400, removal:=423))
        request.bitFirstTime = False
        response = Soap.Call(GetType(VehicleMovedToAnotherLocation), "VehicleMovedToAnotherLocation", request)
        Assert.Equal("001", response.ErrorCode)
        Assert.Equal("ConfigBulkWSError1", response.ErrorMessage)
    End Sub

    Private Shared Function Dispose(ByVal ticket As Long, ByVal charge As Decimal?) As DisposeOfVehicleResponseInfo
        ' dcRecalculateCharge is nullable, so callers can pass Nothing instead of a new charge.
        Return Soap.Call(GetType(DisposeOfVehicle), "DisposeOfVehicle", New DisposeOfVehicleRequestInfo With {.intTicketID = CInt(ticket),
            .intAttendantId = 1, .intStageID = 400, .dtEventDateTime = Now, .ntxtNotes = "Scrapped", .dcRecalculateCharge = charge, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub DisposeOfVehicleRecalculatesTheCharge()
        Dim ticket = NewTicket(400, removal:=423)
        ' An existing removal row with a charge of 100 on a ticket whose balance is 70.
        Db.Insert("INSERT INTO tbl_VehicleRemoval (int_TicketID, int_PoundID, mon_Charge) VALUES (@p0, 1, 100)", ticket)
        Dim response = Dispose(ticket, 250D)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Disposed of", response.ErrorMessage)
        ' The charge is replaced by the recalculated 250.
        Assert.Equal(250D, CDec(Db.Scalar("SELECT mon_Charge FROM tbl_VehicleRemoval WHERE int_TicketID = @p0", ticket)))
        ' The balance moves by the difference between charges: 70 plus (250 minus 100) gives 220.
        Assert.Equal(220D, CDec(Col(ticket, "mon_Balance")))
    End Sub

    Private Shared Function CancelRemoval(ByVal ticket As Long) As vehicleRemovalCancellationResponseInfo
        Return Soap.Call(GetType(VehicleRemovalCancellation), "MarkCancellation", New vehicleRemovalCancellationRequestInfo With {
            .intTicketID = CInt(ticket), .intAttendantId = 1, .intStageID = 400, .dtEventDateTime = Now, .ntxtNotes = "Owner arrived", .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub VehicleRemovalCancellationEndsTheRemoval()
        Dim ticket = NewTicket(400, removal:=421)
        Dim response = CancelRemoval(ticket)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Removal cancelled", response.ErrorMessage)
        Assert.Equal("Vehicle removal cancelled", LastStatus(ticket))
    End Sub

    <Fact>
    Public Sub CancelledOrUnpoundedRemovalsCannotBeDisposedOrCancelledAgain()
        ' Removal stage 426 means cancelled.
        Dim cancelled = NewTicket(400, removal:=426)
        ' Disposing of a cancelled removal is answered with 'VehicleMarkedCancelled'.
        Assert.Equal("VehicleMarkedCancelled", Dispose(cancelled, Nothing).ErrorMessage)
        ' Cancelling an already cancelled removal gets "002".
        Dim again = CancelRemoval(cancelled)
        Assert.Equal("002", again.ErrorCode)
        Assert.Equal("WSVehicleRemovalcancellation2", again.ErrorMessage)
        ' At 420 (marked) the vehicle is not in the pound, so disposal is refused with "003".
        Dim notPounded = Dispose(NewTicket(400, removal:=420), Nothing)
        Assert.Equal("003", notPounded.ErrorCode)
        Assert.Equal("ActionNotPermitted", notPounded.ErrorMessage)
        ' A released vehicle at 424 cannot be cancelled either, and gets "003".
        Dim released = CancelRemoval(NewTicket(400, removal:=424))
        Assert.Equal("003", released.ErrorCode)
        ' A ticket at 401 while the request claims 400 gets "001".
        Dim moved = CancelRemoval(NewTicket(401, removal:=420))
        Assert.Equal("001", moved.ErrorCode)
        Assert.Equal("WSVehicleRemovalcancellation1", moved.ErrorMessage)
    End Sub

    <Fact>
    Public Sub RemovalForceLogOutLogsTheVehicleOutOnce()
        ' A removal vehicle that starts logged in.
        Dim rv = Db.Insert("INSERT INTO tbl_RemovalVehicle (nv_Registration, bit_LoggedIn) VALUES ('TOW 1', 1)")
        Dim ticket = NewTicket(400, removal:=420)
        ' The ticket's removal row points at that vehicle.
        Db.Insert("INSERT INTO tbl_VehicleRemoval (int_TicketID, int_RVID) VALUES (@p0, @p1)", ticket, rv)
        Dim request As New RemovalForceLogOutRequestInfo With {.intEnforceVehicleID = CInt(rv), .intAttendantId = 1, .intTicketID = CInt(ticket),
            .intStageID = 400, .dtEventDateTime = Now, .strNotes = "Crew gone", .nvStatus = "Forced log-out", .nvLocaleID = "en-GB", .nvOperation = "LogOut"}
        ' The method name "dt" is used as it stands; the same request is sent twice.
        Dim response As RemovalForceLogOutResponseInfo = Soap.Call(GetType(RemovalForceLogOut), "dt", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Logged out", response.ErrorMessage)
        ' The vehicle's bit_LoggedIn is cleared to 0, and the value is read as an unsigned number
        ' for the comparison.
        Assert.Equal(0UL, Convert.ToUInt64(Db.Scalar("SELECT bit_LoggedIn FROM tbl_RemovalVehicle WHERE int_RVID = @p0", rv)))
        ' The removal row no longer points at any vehicle.
        Assert.Null(Db.Scalar("SELECT int_RVID FROM tbl_VehicleRemoval WHERE int_TicketID = @p0", ticket))
        Assert.Equal("Forced log-out", LastStatus(ticket))

        ' The vehicle is now logged out, so the repeat is refused with "002".
        response = Soap.Call(GetType(RemovalForceLogOut), "dt", request)
        Assert.Equal("002", response.ErrorCode)
        Assert.Equal("The removal vehicle is not logged in", response.ErrorMessage)
    End Sub

    Private Shared Function ChangeRemovalStage(ByVal ticket As Long, ByVal stage As Integer, ByVal bay As String, ByVal rv As Long) As ChangePVTRemovalStageResponseInfo
        ' Sets the removal stage directly, along with the pound, bay and removal vehicle. The
        ' description and the action to take become the event description and the note.
        Return Soap.Call(GetType(ChangePVTRemovalStage), "ChangePVTRemovalStage", New ChangePVTRemovalStageRequestInfo With {
            .intObjectID = CInt(ticket), .intAttendantID = 1, .intStageID = 400, .intNewRemovalStageID = stage, .intPoundID = 1, .nvBayNumber = bay,
            .intRVID = CInt(rv), .dtPoundChargeDate = Today, .strStatus = "Removal stage set", .nvLocaleID = "en-GB",
            .strDescCol = "Moved into the pound", .sActionToTake = "Release on payment"})
    End Function

    <Fact>
    Public Sub ChangePVTRemovalStageSetsStageBayAndVehicle()
        Dim bay = "C" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim rv = Db.Insert("INSERT INTO tbl_RemovalVehicle (nv_Registration, bit_LoggedIn) VALUES ('TOW 2', 1)")
        Dim ticket = NewTicket(400, removal:=421)
        ' Goes straight from 421 (en route) to 423 (accepted) in one call.
        Dim response = ChangeRemovalStage(ticket, 423, bay, rv)
        Assert.Equal("000", response.ErrorCode)
        ' The message is the text of the new removal stage.
        Assert.Equal("Accepted at pound", response.ErrorMessage)
        Assert.Equal(423, CInt(Col(ticket, "int_ClampRemStageID")))
        Assert.Equal(bay, Db.Scalar("SELECT nv_BayNumber FROM tbl_VehicleRemoval WHERE int_TicketID = @p0", ticket))
        ' strDescCol becomes the event description and sActionToTake the note on the same event.
        Assert.Equal("Moved into the pound|Release on payment", Db.Scalar("SELECT CONCAT_WS('|', e.nv_Desc, n.nt_Notes) FROM tbl_Event e " &
            "JOIN tbl_Notes n ON n.int_EventID = e.int_EventID WHERE e.nv_ObjectType = 'Ticket' AND e.int_ObjectID = @p0", ticket))
    End Sub

    <Fact>
    Public Sub ChangePVTRemovalStageRefusesAnOccupiedBayOrRemovalVehicle()
        Dim bay = "D" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim rv = Db.Insert("INSERT INTO tbl_RemovalVehicle (nv_Registration, bit_LoggedIn) VALUES ('TOW 3', 1)")
        ' The first ticket takes the bay, with rv given as 0.
        Assert.Equal("000", ChangeRemovalStage(NewTicket(400, removal:=421), 423, bay, 0).ErrorCode)
        ' The same bay for a second ticket is refused with "001".
        Dim bayTaken = ChangeRemovalStage(NewTicket(400, removal:=421), 423, bay, 0)
        Assert.Equal("001", bayTaken.ErrorCode)
        Assert.Equal("BayAlreadyOccupied", bayTaken.ErrorMessage)
        ' The vehicle rv is taken by a ticket moving to 421 with an empty bay.
        Assert.Equal("000", ChangeRemovalStage(NewTicket(400, removal:=420), 421, "", rv).ErrorCode)
        ' The same vehicle for another ticket is refused with "002".
        Dim rvTaken = ChangeRemovalStage(NewTicket(400, removal:=420), 421, "", rv)
        Assert.Equal("002", rvTaken.ErrorCode)
        Assert.Equal("RVAlreadyOccupied", rvTaken.ErrorMessage)
    End Sub

    ' ---- Reports, statistics and the PMS feed ----

    <Fact>
    Public Sub PVTIssuedCountsTheTicketsOfThePeriod()
        ' A random day within 3000 days of a fixed start, so the period counted holds only this
        ' test's tickets.
        Dim day = New Date(2031, 1, 1).AddDays(New Random().Next(0, 3000))
        For Each balance In {70D, 20D}
            ' Two tickets issued that day, both with amount 70, one with balance 70 and one with
            ' balance 20.
            Db.Insert("INSERT INTO tbl_Ticket (int_StageID, dt_Issued, mon_Amount, mon_Balance) VALUES (400, @p0, 70, @p1)", day.AddHours(10), balance)
        Next
        ' The period starts and ends on the same day, and the result is an XML string.
        Dim xml As String = Soap.Call(GetType(PVTIssued), "getPVTIssued", day, day)
        Assert.Contains("<PVTIssued>2</PVTIssued>", xml)
        ' Paid equals amount minus balance summed: (70 minus 70) plus (70 minus 20) gives 50. Only
        ' the prefix is matched, so any decimal places may follow.
        Assert.Contains("<PaymentDone>50", xml)
    End Sub

    <Fact>
    Public Sub SaveReportDetailsRecordsTheRunOrRefusesAReversedPeriod()
        ' A random record count identifies this run's report row.
        Dim records = New Random().Next(100000, 999999)
        Dim response As GenericReportResponseInfo = Soap.Call(GetType(GenericReport), "saveReportDetails", New GenericReportRequestInfo With {
            .intAttendantId = 1, .intNoOfRecords = records, .dtFromDate = Today.AddDays(-7), .dtToDate = Today, .dtEventDateTime = Now})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Report details saved", response.ErrorMessage)
        Assert.Equal(1L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_ReportEvent WHERE int_NoOfRecords = @p0", records)))

        ' A period that starts after it ends is refused with "50000".
        response = Soap.Call(GetType(GenericReport), "saveReportDetails", New GenericReportRequestInfo With {
            .intAttendantId = 1, .intNoOfRecords = 1, .dtFromDate = Today, .dtToDate = Today.AddDays(-1), .dtEventDateTime = Now})
        Assert.Equal("50000", response.ErrorCode)
        Assert.Equal("The report starts after it ends", response.ErrorMessage)
    End Sub

    <Fact>
    Public Sub ParkingMachineStubsAnswerWithNothing()
        ' All three parking machine methods return Nothing; the arguments 1UL and 5 are passed as
        ' they stand.
        Assert.Null(Soap.Call(GetType(PSService), "GetParkingSubsystems"))
        Assert.Null(Soap.Call(GetType(PSService), "GetCollectionData", 1UL, 5))
        Assert.Null(Soap.Call(GetType(PSService), "GetStatusData", 1UL, 5))
    End Sub

End Class
