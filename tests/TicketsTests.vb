Imports torriZa

''' <summary>Tickets (PCNs/PVTs) and their life cycle, contacts, fines and the external PVT searches.</summary>
Public Class TicketsTests

    ' Stages seeded by db/10_tickets.sql: 100 PCN issued, 101 notice to owner, 102 keeper enquiry, 103 charge
    ' certificate, 104 debt registered, 111 warrant requested, 106 warrant issued, 107 written off, 108 cancelled,
    ' 109 closed, 110 cancelled with letter (108..110 finish), 120 awaiting payment; fines 180 -> 181. Every open stage may
    ' go to 107..110 (db/50_letters.sql).
    Private Shared Function NewTicket(ByVal stage As Integer, Optional ByVal reg As String = "AB12CDE", Optional ByVal amount As Decimal = 70D, Optional ByVal balance As Decimal = 70D) As Long
        ' Inserts a ticket straight into tbl_Ticket without going through any service, always for
        ' organisation 1, location 1 and contravention 1. The PCN number is "TK" plus the first 12
        ' hex digits of a new Guid, so each call gets a distinct number. The id that Db.Insert
        ' returns is used as the ticket id everywhere below.
        Return Db.Insert("INSERT INTO tbl_Ticket (nv_PCNNumber, int_OrganisationID, int_StageID, nv_VRM, mon_Amount, mon_Balance, int_LocationID, int_ContraventionID, dt_Issued) VALUES (@p0, 1, @p1, @p2, @p3, @p4, 1, 1, NOW())",
            "TK" & Guid.NewGuid().ToString("N").Substring(0, 12), stage, reg, amount, balance)
    End Function

    Private Shared Function Col(ByVal ticket As Long, ByVal column As String) As Object
        ' The column name is spliced into the SQL text, so only literal column names from this
        ' file are passed in.
        Return Db.Scalar("SELECT " & column & " FROM tbl_Ticket WHERE int_TicketID = @p0", ticket)
    End Function

    Private Shared Function Stage(ByVal ticket As Long) As Integer
        ' Reads int_StageID; tests compare it with the stage numbers listed above the class.
        Return CInt(Col(ticket, "int_StageID"))
    End Function

    Private Shared Function Contact(ByVal objectType As String, ByVal id As Long, ByVal category As Integer, ByVal column As String) As Object
        ' Reads a field of the current (bit_Current = 1) contact of one category for a ticket or
        ' scratch card. The tests find owner details in category 1 and driver details in category
        ' 2.
        Return Db.Scalar("SELECT " & column & " FROM tbl_Contact WHERE nv_ObjectType = @p0 AND int_ObjectID = @p1 AND int_ContactCategoryID = @p2 AND bit_Current = 1", objectType, id, category)
    End Function

    Private Shared Sub Check(ByVal response As Object, ByVal code As String, Optional ByVal message As String = Nothing)
        ' ErrorCode and ErrorMessage are read late-bound, so any response class that has both
        ' members can be checked. The message is compared only when one is given.
        Assert.Equal(code, CStr(response.ErrorCode))
        If message IsNot Nothing Then Assert.Equal(message, CStr(response.ErrorMessage))
    End Sub

    Private Shared Function NewPcn(ByVal pcn As String, Optional ByVal handheld As String = "HH001", Optional ByVal operation As String = "ADDPCN") As addTicketRequestInfo
        ' Fills every field an issue needs at stage 100 for organisation 1. The registration is
        ' "TK" plus the PCN, so each PCN gets its own registration. The default handheld HH001 is
        ' one the service accepts, as the tests below rely on.
        Return New addTicketRequestInfo With {.nvOperation = operation, .intOrganisationID = 1, .intStageID = 100, .strTicketNumber = pcn,
            .dtDateandTimeIssued = Now, .intAttendantID = 1, .strReg = "TK" & pcn, .strMake = "Ford", .strModel = "Focus", .strColour = "Red",
            .strHandheldID = handheld, .intContraventionID = 1, .intLocationID = 1, .strValvePosition = "1", .strBitValues = "0",
            .strVehicleOwnerName = "Olga Owner", .strVehicleOwnerAddr1 = "1 Main Road", .strVehicleOwnerPostCode = "AB1 2CD", .intUserAssignedTo = 1}
    End Function

    ''' <summary>Issues a new PCN (stage 100) through AddTicket.addTicket and returns its id.</summary>
    Friend Shared Function Issue() As Long
        ' Issues a PCN with a fresh number through the real service and returns the id from the
        ' response without checking its error code.
        Return CType(Soap.Call(GetType(AddTicket), "addTicket", NewPcn("P" & Guid.NewGuid().ToString("N").Substring(0, 10))), addTicketResponseInfo).intTicketId
    End Function

    <Fact>
    Public Sub AddTicketIssuesPcnsAndCitations()
        ' "P" plus 10 hex digits keeps the number unique across runs; the same value is reused
        ' below to provoke the duplicate error.
        Dim pcn = "P" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Dim response As addTicketResponseInfo = Soap.Call(GetType(AddTicket), "addTicket", NewPcn(pcn))
        Check(response, "000", "PCN added successfully.")
        Dim id As Long = response.intTicketId
        Assert.Equal(pcn, Col(id, "nv_PCNNumber"))
        Assert.Equal(70D, CDec(Col(id, "mon_Balance")))
        ' The owner name sent with the PCN ends up as the ticket's current category 1 contact.
        Assert.Equal("Olga Owner", Contact("Ticket", id, 1, "nv_ContactName"))

        ' A citation reuses the PCN fields with a "C" prefix, operation ADDCitation and an empty
        ' handheld, and still gets 000. An unknown handheld on a PCN gets 002 further down.
        Dim citation = NewPcn("C" & pcn, "", "ADDCitation")
        citation.mon_EPContraventionCost = 45D
        citation.str_XMLData = "<ep/>"
        citation.binAttachment1 = Convert.ToBase64String(New Byte() {1, 2, 3})
        citation.nvOriginalFileName1 = "photo.jpg"
        response = Soap.Call(GetType(AddTicket), "addTicket", citation)
        Check(response, "000")
        ' The citation's amount is taken from mon_EPContraventionCost (45), not the 70 seen for
        ' the plain PCN.
        Assert.Equal(45D, CDec(Col(response.intTicketId, "mon_Amount")))
        Dim photos As GetPhotographResponse = Soap.Call(GetType(CPMSPvt3), "GetPhotograph", New GetPhotographRequest With {.ticketnumber = "C" & pcn})
        Assert.Equal("photo.jpg", photos.Photos.Single().ImageName)
        ' The base64 attachment stored with the citation comes back unchanged through
        ' GetPhotograph of another service, looked up by ticket number.
        Assert.Equal(citation.binAttachment1, photos.Photos.Single().Image)

        ' The same PCN number again gives 001 before anything is written; a new number with an
        ' unknown handheld gives 002.
        Check(Soap.Call(GetType(AddTicket), "addTicket", NewPcn(pcn)), "001", "PCNAlreadyExists")
        Check(Soap.Call(GetType(AddTicket), "addTicket", NewPcn("N" & pcn, "HH-UNKNOWN")), "002", "HandheldNotPresent")
    End Sub

    <Fact>
    Public Sub AddProofOfOwnershipRecordsTheProof()
        Dim ticket = NewTicket(100)
        Dim request As New AddProofOfOwnershipRequestInfo With {.intTicketID = CInt(ticket), .isOwner = True, .nvStatus = "Proof", .intStageID = 100,
            .intAttendantID = 1, .nvLocaleID = "en-GB", .intProofOfVehicleOwnership = 2, .intProofOfIdentityOwner = 3, .ntxtTextDesc = "V5C seen"}
        Check(Soap.Call(GetType(AddProofOfOwnership), "AddProofOfOwnership", request), "000", "Proof of ownership recorded.")
        ' The proof type sent as intProofOfVehicleOwnership is stored on a tbl_ProofOfOwnership
        ' row for the ticket.
        Assert.Equal(2, CInt(Db.Scalar("SELECT int_ProofOfVehicleOwnership FROM tbl_ProofOfOwnership WHERE int_TicketID = @p0", ticket)))

        request.intStageID = 101
        ' The request's intStageID must equal the ticket's current stage. Claiming 101 for a
        ' ticket still at 100 gives 100.
        Check(Soap.Call(GetType(AddProofOfOwnership), "AddProofOfOwnership", request), "100", "WSPCNMovedToAnotherStage")
        request.intTicketID = CInt(NewTicket(109))
        request.intStageID = 109
        ' A ticket at finish stage 109 gives 002 even when the stage in the request matches.
        Check(Soap.Call(GetType(AddProofOfOwnership), "AddProofOfOwnership", request), "002", "WSFinishStateMovedState")
    End Sub

    <Fact>
    Public Sub AddContactSavesContactsOfTicketsAndScratchCards()
        Dim ticket = NewTicket(100)
        Dim request As New AddContactRequestInfo With {.intAttendantID = 1, .intTicketID = CInt(ticket), .intContactCategoryID = 3, .nvSalutation = "Ms",
            .nvFirstName = "Cora", .nvSurName = "Contact", .nvAddressLine1 = "2 Side Street", .nvPostCode = "CD3 4EF", .nvEmail = "cora@example.org",
            .int_SourceType = 1, .nvLocaleID = "en-GB", .intOrganizationId = 1}
        ' With int_SourceType 1 the contact is attached to the ticket under the requested category
        ' 3.
        Check(Soap.Call(GetType(AddContact), "dw", request), "000", "Contact saved successfully.")
        Assert.Equal("cora@example.org", Contact("Ticket", ticket, 3, "nv_Email"))

        request.int_SourceType = 14
        request.intTicketID = 777
        ' Source type 14 files the contact under object type ScratchCard, here with id 777. The
        ' contact name is the first name and surname joined by a space.
        Check(Soap.Call(GetType(AddContact), "dw", request), "000")
        Assert.Equal("Cora Contact", Contact("ScratchCard", 777, 3, "nv_ContactName"))

        Dim cancelled = NewTicket(108)
        ' The cancelled flag is set directly. The service answers 001 for a cancelled ticket and
        ' 002 for a closed one.
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", cancelled)
        request.int_SourceType = 1
        request.intTicketID = CInt(cancelled)
        Check(Soap.Call(GetType(AddContact), "dw", request), "001", "PCNCancelled")
        request.intTicketID = CInt(NewTicket(109))
        Check(Soap.Call(GetType(AddContact), "dw", request), "002", "OperationNotpermitted")
    End Sub

    <Fact>
    Public Sub AddUpdateContactKeepsTheOrganisationsContacts()
        ' A random suffix makes the name unique, so the lookup by name finds exactly this contact.
        Dim name = "Bailiffs " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim request As New AddUPdateContactRequestInfo With {.strOperation = "Add", .intOrganisationID = 1, .int_ContactCategoryID = 3,
            .nv_ContactName = name, .nv_ContactAddress1 = "3 Court Lane", .nv_ContactPostCode = "EF5 6GH", .nv_ContactTelephoneNumber = "0101",
            .intAttendantID = 1, .nvLocaleID = "en-GB"}
        Check(Soap.Call(GetType(AddUPdateContact), "AddUpdateContact", request), "000", "Contact added successfully.")
        Dim id = CLng(Db.Scalar("SELECT int_ContactID FROM tbl_Contact WHERE nv_ContactName = @p0", name))

        request.strOperation = "Update"
        request.intContactID = CInt(id)
        request.nv_ContactTelephoneNumber = "0202"
        ' An update needs the id found above. The new telephone number is stored in nv_PhoneNo.
        Check(Soap.Call(GetType(AddUPdateContact), "AddUpdateContact", request), "000", "Contact updated successfully.")
        Assert.Equal("0202", Db.Scalar("SELECT nv_PhoneNo FROM tbl_Contact WHERE int_ContactID = @p0", id))

        ' The caller reports a database error with code 111 and its text.
        request.intContactID = 0
        ' Id 0 matches no contact.
        Check(Soap.Call(GetType(AddUPdateContact), "AddUpdateContact", request), "111", "The contact does not exist.")
    End Sub

    <Fact>
    Public Sub AllowAdditionalDaysMovesTheNextStageDate()
        Dim ticket = NewTicket(100)
        ' The new next stage date is dtNextStageDate plus intNoOfDays, so seven days after the
        ' date sent. Both the stored value and the day-first date in the message show this.
        Dim request As New allowAdditionalDaysRequestInfo With {.intTicketID = CInt(ticket), .dtNextStageDate = New Date(2030, 1, 1), .ntxtNotes = "Asked for time",
            .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = 100, .intNoOfDays = 7, .nvNextStageDate = "01/01/2030", .intAssignedTo = 1, .nvLocaleID = "en-GB"}
        Check(Soap.Call(GetType(AllowAdditionalDays), "AddAdditionalDays", request), "000", "Additional days allowed. Next stage date: 08/01/2030.")
        Assert.Equal(New Date(2030, 1, 8), CDate(Col(ticket, "dt_NextStageDate")))

        request.intAssignedTo = 999999
        ' An assignee that does not exist gives 002.
        Check(Soap.Call(GetType(AllowAdditionalDays), "AddAdditionalDays", request), "002", "WSAssinTicketError2")
    End Sub

    <Fact>
    Public Sub AssignAndUnassignSetTheTicketsUser()
        Dim ticket = NewTicket(100)
        Dim assign As New assignObjectRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .intAttendantAssigned = 1, .strNotes = "Yours",
            .intStageID = 100, .intSourceType = 1, .pstrStatus = "Assigned", .nvLocaleID = "en-GB"}
        ' Assigning stores intAttendantAssigned in int_AssignedTo.
        Check(Soap.Call(GetType(AssignTicket), "assignObject", assign), "000", "Assigned successfully.")
        Assert.Equal(1, CInt(Col(ticket, "int_AssignedTo")))

        Dim unassign As New UnassignObjectRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .intStageID = 100, .intSourceType = 1, .nvLocaleID = "en-GB"}
        Check(Soap.Call(GetType(UnassignTicket), "UnassignObject", unassign), "000", "Unassigned successfully.")
        ' Unassigning clears the column to null. A second unassign finds nothing assigned and
        ' gives 003.
        Assert.Null(Col(ticket, "int_AssignedTo"))
        Check(Soap.Call(GetType(UnassignTicket), "UnassignObject", unassign), "003", "WSUnAssignError")

        assign.intAttendantAssigned = 999999
        ' Each step keeps the earlier bad value. The stale stage gives 002 even though the
        ' assignee is still unknown, and the finished ticket gives 001 with both stage and
        ' assignee set. So the finish and stage checks come before the user check.
        Check(Soap.Call(GetType(AssignTicket), "assignObject", assign), "003", "WSAssinTicketError3")
        assign.intStageID = 101
        Check(Soap.Call(GetType(AssignTicket), "assignObject", assign), "002", "WSAssinTicketError2")
        assign.intTicketID = CInt(NewTicket(109))
        assign.intStageID = 109
        Check(Soap.Call(GetType(AssignTicket), "assignObject", assign), "001", "WSAssinTicketError1")
    End Sub

    <Fact>
    Public Sub AutoGenerateFineNumberFollowsTheOrganisationsPattern()
        ' A new organisation makes this configuration row the only one the service can use for it.
        Dim org = Db.Insert("INSERT INTO tbl_Organisation (nv_OrganisationName) VALUES ('Fine council')")
        Db.Insert("INSERT INTO tbl_Configuration (int_OrganisationID, nv_FinePrefix, nv_FineNumPattern, nv_FineNumber) VALUES (@p0, 'FN', 'FF9999', 'FN0041')", org)
        Dim response As AutoGenerateFineNumberResponseInfo = Soap.Call(GetType(AutoGenerateFineNumber), "ce", New AutoGenerateFineNumberRequestInfo With {.intOrganisationID = CInt(org), .intAttendantId = 1})
        Check(response, "000")
        ' With pattern FF9999 the stored FN0041 is followed by FN0042.
        Assert.Equal("FN0042", response.strFineNumber)

        Db.Scalar("UPDATE tbl_Configuration SET nv_FinePrefix = 'FNX' WHERE int_OrganisationID = @p0", org)
        response = Soap.Call(GetType(AutoGenerateFineNumber), "ce", New AutoGenerateFineNumberRequestInfo With {.intOrganisationID = CInt(org), .intAttendantId = 1})
        ' Once the prefix is changed to FNX, the service answers 003 with an empty number.
        Check(response, "003")
        Assert.Equal("", response.strFineNumber)

        ' A Z at the end of the letters wraps to A and carries left.
        Db.Scalar("UPDATE tbl_Configuration SET nv_FinePrefix = 'FN', nv_FineNumPattern = 'FFAA99', nv_FineNumber = 'FNAZ99' WHERE int_OrganisationID = @p0", org)
        response = Soap.Call(GetType(AutoGenerateFineNumber), "ce", New AutoGenerateFineNumberRequestInfo With {.intOrganisationID = CInt(org), .intAttendantId = 1})
        ' Under pattern FFAA99, FNAZ99 goes to FNBA00. The digits 99 wrap to 00 and carry, Z wraps
        ' to A and carries, and the A before it becomes B.
        Assert.Equal("FNBA00", response.strFineNumber)
    End Sub

    Private Shared Function Cancel(ByVal ticket As Long, ByVal stage As Integer) As cancelTicketResponseInfo
        ' Every cancel sends the same note, which the test below reads back from tbl_Notes.
        Return Soap.Call(GetType(CancelTicket), "Cancel", New cancelTicketRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1,
            .strAddNote = "Cancelled on appeal", .dtEventDateTime = Now, .intStageID = stage, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub CancelTicketCancelsAndRejectsStaleOrDisallowedCancels()
        Dim ticket = NewTicket(100)
        Check(Cancel(ticket, 100), "000", "PCN cancelled successfully.")
        Assert.Equal(108, Stage(ticket))
        ' The bit column is converted to UInt64 so the comparison does not depend on the column's
        ' CLR type.
        Assert.Equal(1UL, Convert.ToUInt64(Col(ticket, "bit_Cancelled")))
        Assert.Equal("Cancelled on appeal", Db.Scalar("SELECT nt_Notes FROM tbl_Notes WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", ticket))

        ' Each rejection has its own code. An already cancelled ticket gives 001, a ticket at 101
        ' claimed as 100 gives 002, and a closed ticket gives 100 and stays at 109.
        Check(Cancel(ticket, 108), "001", "PCNCancelled")
        Check(Cancel(NewTicket(101), 100), "002", "WSAssinTicketError2")
        Dim closed = NewTicket(109)
        Check(Cancel(closed, 109), "100", "OperationNotpermitted")
        Assert.Equal(109, Stage(closed))
    End Sub

    <Fact>
    Public Sub CancelAndSendLetterCancelsAndKeepsTheDriver()
        Dim ticket = NewTicket(101)
        Dim request As New cancelAndSendLetterRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .strAddNote = "Letter", .dtEventDateTime = Now,
            .intStageID = 101, .strDriverName = "Dan Driver", .strDriverAddress1 = "4 Lane", .strDriverPostcode = "GH7 8IJ", .nvLocaleID = "en-GB"}
        ' Cancelling with a letter moves the ticket to 110 and stores the driver as its category 2
        ' contact. A second call sees the cancelled ticket and gives 001.
        Check(Soap.Call(GetType(CancelAndSendLetter), "cancelAndSendLetter", request), "000", "PCN cancelled and letter sent.")
        Assert.Equal(110, Stage(ticket))
        Assert.Equal("Dan Driver", Contact("Ticket", ticket, 2, "nv_ContactName"))
        Check(Soap.Call(GetType(CancelAndSendLetter), "cancelAndSendLetter", request), "001", "PCNCancelled")
    End Sub

    <Fact>
    Public Sub AddressChangesKeepTheNewOwnerAndDriver()
        Dim ticket = NewTicket(100)
        Dim owner As New ChangeOwnerAddressRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .strNotes = "New keeper", .dtEventDateTime = Now,
            .intStageID = 100, .strNewName = "Nora New", .strNewAddress1 = "5 Hill", .strNewPostcode = "JK9 0LM", .strOldDetails = "Olga Owner"}
        ' Changing the owner moves the ticket from 100 to 101 and replaces the category 1 contact.
        ' Resending with stage 100 gives 001, and a ticket at 120 gives 100.
        Check(Soap.Call(GetType(ChangeOwnerAddress), "ChangeOwnerAddress", owner), "000", "Owner address changed successfully.")
        Assert.Equal(101, Stage(ticket))
        Assert.Equal("Nora New", Contact("Ticket", ticket, 1, "nv_ContactName"))
        Check(Soap.Call(GetType(ChangeOwnerAddress), "ChangeOwnerAddress", owner), "001")
        owner.intTicketID = CInt(NewTicket(120))
        owner.intStageID = 120
        Check(Soap.Call(GetType(ChangeOwnerAddress), "ChangeOwnerAddress", owner), "100")

        Dim driver As New ChangeDriverOrCorrespondenceAddressRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .strNotes = "Driver named",
            .dtEventDateTime = Now, .intStageID = 101, .strNewName = "Dora Driver", .strNewAddress1 = "6 Vale", .strXMLAdditionalInfo = "<info/>"}
        ' Changing the driver keeps the stage at 101 and replaces the category 2 contact. After
        ' the cancelled flag is set, the same request gives 002.
        Check(Soap.Call(GetType(ChangeDriverOrCorrespondenceAddress), "dm", driver), "000", "Driver address changed successfully.")
        Assert.Equal("Dora Driver", Contact("Ticket", ticket, 2, "nv_ContactName"))
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", ticket)
        Check(Soap.Call(GetType(ChangeDriverOrCorrespondenceAddress), "dm", driver), "002")
    End Sub

    <Fact>
    Public Sub FinesAreImportedAndClosed()
        Dim number = "F" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' The fine starts at stage 180 with a fresh number, so the duplicate check below is
        ' triggered only by the second import.
        Dim request As New ImportFineRequestInfo With {.intAttendantID = 1, .intOrganisationID = 1, .intStageID = 180, .intFineBatchFileID = 1,
            .dtDueDate = Now.AddDays(30), .dtCourtDate = Now.AddDays(60), .dtImportedDateTime = Now, .dtEventDateTime = Now, .dtExtractDate = Now,
            .nvFineNumber = number, .nvCaseNumber = "CASE1", .nvOffenceDescription = "Unpaid PCN", .monAmount = 120, .monBalance = 120,
            .nvContactName = "Fred Fine", .EventStatus = "Imported", .nvFileName = "batch1.txt", .nvLocaleID = "en-GB"}
        Dim imported As ImportFineResponseInfo = Soap.Call(GetType(ImportFine), "Import", request)
        Check(imported, "000", "Fine imported successfully.")
        Assert.Equal(number, Db.Scalar("SELECT nv_FineNumber FROM tbl_Fine WHERE int_FineID = @p0", imported.intFineId))
        Check(Soap.Call(GetType(ImportFine), "Import", request), "001", "DuplicateFineNumber")

        Dim close As New CloseFineRequestInfo With {.intAttendantId = 1, .intFineId = imported.intFineId, .intStageID = 180, .nvStatus = "Closed",
            .strNotes = "Paid at court", .intNextStageID = 181, .bitSaveStageID = True, .nvLocaleID = "en-GB"}
        Check(Soap.Call(GetType(CloseFine), "CloseFine", close), "000", "Fine closed successfully.")
        Assert.Equal(181, CInt(Db.Scalar("SELECT int_StageID FROM tbl_Fine WHERE int_FineID = @p0", imported.intFineId)))
        Check(Soap.Call(GetType(CloseFine), "CloseFine", close), "001")
    End Sub

    Private Shared Function Edit(ByVal method As String, ByVal ticket As Long) As editTicketRequestInfo
        ' Every edit request carries a new ticket number, and its notes and case number are built
        ' from the method name, so case numbers come out as "C-EditTicketDetails" and the like.
        ' strUpdateTab also carries the method name.
        Return New editTicketRequestInfo With {.intTicketID = CInt(ticket), .nvTicketNumber = "E" & Guid.NewGuid().ToString("N").Substring(0, 10),
            .nvWarningNoticeNumber = "", .nvReg = "ED1 T", .intUserAssignedTo = 1, .intOrganisationID = 1, .nvMake = "Audi", .nvModel = "A3", .nvColour = "Blue",
            .intAttendantId = 1, .intLocationId = 1, .intContraventionId = 1, .nvSpecialIndicator = "", .dtDateandTimeIssued = Now, .nvBitValues = "0",
            .nvValvePosition = "", .nvAffixedVehicle = "", .dtObservedFrom = Now, .nvTaxNumber = "", .nvRefundChequeNumber = "", .nvRefundContactName = "",
            .nvVehicleDriverName = "Ed Driver", .nvVehicleDriverAddr1 = "7 Way", .nvVehicleDriverAddr2 = "", .nvVehicleDriverAddr3 = "",
            .nvVehicleDriverAddr4 = "", .nvVehicleDriverAddr5 = "", .nvVehicleDriverPostCode = "", .nvVehicleDriverCountry = "", .ntxtNotes = "Edited via " & method,
            .nvCaseNumber = "C-" & method, .nvType = "", .strUpdateTab = method}
    End Function

    <Fact>
    Public Sub EditTicketChangesItsDetails()
        Dim ticket = NewTicket(100)
        Dim request = Edit("EditTicketTopPane", ticket)
        ' The top pane edit writes the new PCN number and VRM.
        Check(Soap.Call(GetType(EditTicket), "EditTicketTopPane", request), "000", "PCN details updated successfully.")
        Assert.Equal(request.nvTicketNumber, Col(ticket, "nv_PCNNumber"))
        Assert.Equal("ED1 T", Col(ticket, "nv_VRM"))

        request = Edit("EditTicketDetails", ticket)
        ' The details edit writes the case number and the driver as the category 2 contact.
        Check(Soap.Call(GetType(EditTicket), "EditTicketDetails", request), "000", "PCN details updated successfully.")
        Assert.Equal("C-EditTicketDetails", Col(ticket, "nv_CaseNumber"))
        Assert.Equal("Ed Driver", Contact("Ticket", ticket, 2, "nv_ContactName"))

        request = Edit("EditAllTicketDetails", ticket)
        ' The message for this method says "Ticket" where the others say "PCN".
        Check(Soap.Call(GetType(EditTicket), "EditAllTicketDetails", request), "000", "Ticket details updated successfully.")
        Assert.Equal("Audi", Col(ticket, "nv_Make"))

        request = Edit("EditTicketOverview", ticket)
        request.nvMake = "Skoda" : request.nvHandHeld = "HH001" : request.monContraventionCost = 50D : request.monAdditionalCharge = 10D
        request.monBalanceOutstanding = 60D : request.nvVehicleOwnerName = "Otto Owner" : request.nvVehicleOwnerAddr1 = "2 High St"
        Check(Soap.Call(GetType(EditTicket), "EditTicketOverview", request), "000", "PCN details updated successfully.")
        Assert.Equal("Skoda", Col(ticket, "nv_Make"))
        Assert.Equal("HH001", Col(ticket, "nv_HandHeldID"))
        ' Amount and balance are both expected at 60, equal to the 50 cost plus the 10 charge and
        ' to the 60 outstanding sent.
        Assert.Equal(60D, CDec(Col(ticket, "mon_Amount")))
        Assert.Equal(60D, CDec(Col(ticket, "mon_Balance")))
        Assert.Equal("Otto Owner", Contact("Ticket", ticket, 1, "nv_ContactName"))
        request.nvHandHeld = "HH-UNKNOWN"
        ' An unknown handheld in an overview edit gives 003.
        Check(Soap.Call(GetType(EditTicket), "EditTicketOverview", request), "003")

        Dim other = Edit("EditTicketTopPane", NewTicket(100))
        other.nvTicketNumber = CStr(Col(ticket, "nv_PCNNumber"))
        ' Giving a second ticket the first one's PCN number gives 001. After the first ticket is
        ' cancelled, editing it gives 002.
        Check(Soap.Call(GetType(EditTicket), "EditTicketTopPane", other), "001")
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", ticket)
        Check(Soap.Call(GetType(EditTicket), "EditTicketDetails", Edit("EditTicketDetails", ticket)), "002")
    End Sub

    <Fact>
    Public Sub ExternalSearchesFindOpenPvts()
        ' "S" plus seven upper-case hex digits gives a registration used only by this test's two
        ' tickets.
        Dim reg = "S" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
        ' Only the open ticket carries amount 70 and balance 60; the second ticket with the same
        ' registration is closed at 109.
        Dim ticket = NewTicket(100, reg, 70D, 60D)
        Dim pcn = CStr(Col(ticket, "nv_PCNNumber"))
        NewTicket(109, reg)

        Dim byReg As New GetPVTsRequest With {.Reg = reg, .LocaleID = "en"}
        ' All four entry points must agree, two taking the request object and the CPMSWSTest ones
        ' taking plain arguments. Only the open ticket is listed, its amount is the 60 balance
        ' rather than the 70, and it can be paid.
        For Each list As GetPVTsResponse In {Soap.Call(GetType(CPMSPvt), "GetPVTs", byReg), Soap.Call(GetType(WS.CPMSPvt2), "GetPVTs2", byReg),
                Soap.Call(GetType(CPMSWSTest), "GetPVTsTest", reg, 0, 0, "0", False, "en"), Soap.Call(GetType(CPMSWSTest), "GetPVTsTest2", reg, 0, 0, "0", False, "en")}
            Assert.Equal("000", list.ResponseCode)
            Assert.Equal(pcn, list.PVTList.Single().ticketNumber)
            Assert.Equal(60D, list.PVTList(0).amount)
            Assert.True(list.PVTList(0).canBePaid)
        Next
        byReg.IncludeClosed = True
        ' IncludeClosed adds the ticket at 109, giving 2.
        Assert.Equal(2, CType(Soap.Call(GetType(CPMSPvt), "GetPVTs", byReg), GetPVTsResponse).PVTList.Count)

        Dim byNumber As New SearchPVTRequest With {.TicketNumber = pcn, .Locale = "en"}
        For Each one As SearchPVTResponse In {Soap.Call(GetType(CPMSPvt), "SearchPVT", byNumber), Soap.Call(GetType(WS.CPMSPvt2), "SearchPVT2", byNumber),
                Soap.Call(GetType(CPMSWSTest), "SearchPVTTest", pcn, False, "en"), Soap.Call(GetType(CPMSWSTest), "SearchPVTTest2", pcn, False, "en")}
            Assert.Equal("000", one.ResponseCode)
            Assert.Equal(reg, one.reg)
            ' NewTicket always uses location 1, so this is the name every search reports for it.
            Assert.Equal("High Street", one.location)
        Next

        Dim found As SearchTicketResponse = Soap.Call(GetType(CPMSPvt3), "SearchTicket", New SearchTicketRequest With {.carregistration = reg, .ticketnumber = pcn})
        Assert.Equal("TRUE", found.valid)
        ' SearchTicket answers in strings: the validity as upper-case TRUE or FALSE and the 60
        ' balance with two decimals.
        Assert.Equal("60.00", found.amount)
        Dim missing As SearchTicketResponse = Soap.Call(GetType(CPMSPvt3), "SearchTicket", New SearchTicketRequest With {.carregistration = reg, .ticketnumber = "NONE"})
        Assert.Equal("FALSE", missing.valid)
        ' A number that matches nothing gives FALSE and this fixed message.
        Assert.Equal("NO MATCHING TICKET FOUND IN SYSTEM", missing.message)
    End Sub

    Private Shared Function Finish(ByVal ticket As Long, ByVal stage As Integer) As FinishStateResponseInfo
        ' Wraps the cp method of FinishState with the given ticket and claimed stage, using the
        ' current time for every date.
        Return Soap.Call(GetType(FinishState), "cp", New FinishStateRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = stage,
            .dtEventDateTime = Now, .dtNextStageDate = Now, .dtCurrentDate = Now, .strNotes = "Done", .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub FinishStateClosesTheTicket()
        Dim ticket = NewTicket(100)
        ' Finishing moves the ticket to 109. Repeating with stage 100 gives 002, and finishing a
        ' ticket already at 109 gives 003.
        Check(Finish(ticket, 100), "000", "PCN closed.")
        Assert.Equal(109, Stage(ticket))
        Check(Finish(ticket, 100), "002", "WSFinishStateMovedState")
        Check(Finish(NewTicket(109), 109), "003", "WSFinishStateNotPermitted")
    End Sub

    <Fact>
    Public Sub MoveToOtherStageMovesToAnAllowedStage()
        Dim ticket = NewTicket(100)
        Dim request As New MoveToOtherStageRequestInfo With {.intObjectID = CInt(ticket), .intAttendantID = 1, .strNotes = "Moved", .intStageID = 101,
            .intSourceType = 1, .strStatus = "Moved", .nvLocaleID = "en-GB"}
        ' The ticket moves to intStageID, and the message names the stage reached. Moving from 101
        ' to 106 is refused with 002.
        Check(Soap.Call(GetType(MoveToOtherStage), "cd", request), "000", "Moved to Notice to owner.")
        Assert.Equal(101, Stage(ticket))
        request.intStageID = 106
        Check(Soap.Call(GetType(MoveToOtherStage), "cd", request), "002", "OperationNotpermitted")
    End Sub

    <Fact>
    Public Sub HoldsArePutOnAndRemoved()
        Dim ticket = NewTicket(101)
        Dim hold As New PutTicketOnHoldRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 101, .dtEventDateTime = Now,
            .strNotes = "Awaiting evidence", .nvLocaleID = "en-GB"}
        Check(Soap.Call(GetType(PutTicketOnHold), "PutTicketOnHold", hold), "000", "PCN put on hold.")
        ' Putting a ticket at 101 on hold sets bit_OnHold.
        Assert.Equal(1UL, Convert.ToUInt64(Col(ticket, "bit_OnHold")))

        Dim remove As New WS.RemoveHoldFromTicketRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 101, .dtEventDateTime = Now,
            .dtNextStageDate = New Date(2031, 2, 3), .strNotes = "Evidence in", .nvLocaleID = "en-GB"}
        Check(Soap.Call(GetType(WS.RemoveHoldFromTicket), "RemoveHoldFromTicket", remove), "000", "Hold removed from PCN.")
        Assert.Equal(0UL, Convert.ToUInt64(Col(ticket, "bit_OnHold")))
        ' Removing the hold clears the flag and stores dtNextStageDate. Removing it again gives
        ' 003.
        Assert.Equal(New Date(2031, 2, 3), CDate(Col(ticket, "dt_NextStageDate")))
        Check(Soap.Call(GetType(WS.RemoveHoldFromTicket), "RemoveHoldFromTicket", remove), "003")

        hold.intStageID = 100
        ' A stage mismatch gives 100 here, and a finished ticket gives 002.
        Check(Soap.Call(GetType(PutTicketOnHold), "PutTicketOnHold", hold), "100")
        hold.intTicketID = CInt(NewTicket(109))
        hold.intStageID = 109
        Check(Soap.Call(GetType(PutTicketOnHold), "PutTicketOnHold", hold), "002")
    End Sub

    <Fact>
    Public Sub ReIssuePcnReissuesUnpaidPcns()
        Dim ticket = NewTicket(101)
        Dim request As New ReIssuePCNRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .strNotes = "Reissued", .dtEventDateTime = Now, .intStageID = 101}
        ' Reissuing moves a ticket from 101 back to 100; repeating with stage 101 gives 001.
        Check(Soap.Call(GetType(ReIssuePCN), "ReIssuePCN", request), "000", "PCN re-issued.")
        Assert.Equal(100, Stage(ticket))
        Check(Soap.Call(GetType(ReIssuePCN), "ReIssuePCN", request), "001")

        ' The empty argument keeps the default registration. A 70 ticket with balance 0 gives 002,
        ' and one with 20 left gives 003.
        request.intTicketID = CInt(NewTicket(101, , 70D, 0D))
        Check(Soap.Call(GetType(ReIssuePCN), "ReIssuePCN", request), "002")
        request.intTicketID = CInt(NewTicket(101, , 70D, 20D))
        Check(Soap.Call(GetType(ReIssuePCN), "ReIssuePCN", request), "003")
    End Sub

    <Fact>
    Public Sub NvdfEventRecordsTheKeeper()
        Dim ticket = NewTicket(102)
        Dim request As New NVDFEventRequestInfo With {.intTicketID = CInt(ticket), .intStageID = 102, .intOrganisationID = 1, .intAttendantId = 1,
            .nv_VehicleOwnerName = "Kim Keeper", .nv_VehicleOwnerAddr1 = "8 Row", .nv_VehicleOwnerPostCode = "MN1 2OP", .nv_LAMake = "VAUXHALL", .nv_LAModel = "CORSA"}
        ' The keeper becomes the category 1 contact, and the make sent as nv_LAMake is stored on
        ' the ticket.
        Check(Soap.Call(GetType(NVDFEvent), "ap", request), "000", "Keeper details recorded.")
        Assert.Equal("Kim Keeper", Contact("Ticket", ticket, 1, "nv_ContactName"))
        Assert.Equal("VAUXHALL", Col(ticket, "nv_LAMake"))
        request.intTicketID = Integer.MaxValue
        ' Integer.MaxValue stands for an id no ticket has, which gives 003.
        Check(Soap.Call(GetType(NVDFEvent), "ap", request), "003")
    End Sub

    <Fact>
    Public Sub RestartStateSetsTheNextStageDate()
        Dim ticket = NewTicket(101)
        Dim request As New RestartStateRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1, .strNotes = "Restart", .dtEventDateTime = Now,
            .strStateName = "Notice to owner", .dtNextStateDate = New Date(2030, 5, 6), .intStageID = 101, .strReturnDateFormat = "dd/MM/yyyy", .nvLocaleID = "en-GB"}
        ' The stored next stage date is the one sent. Only strReturnDateFormat changes the
        ' message: dd/MM/yyyy writes day first and MM/dd/yyyy month first, both for the same
        ' stored date.
        Check(Soap.Call(GetType(RestartState), "RestartState", request), "000", "State restarted. Next stage date: 06/05/2030.")
        Assert.Equal(New Date(2030, 5, 6), CDate(Col(ticket, "dt_NextStageDate")))
        request.strReturnDateFormat = "MM/dd/yyyy"
        Check(Soap.Call(GetType(RestartState), "RestartState", request), "000", "State restarted. Next stage date: 05/06/2030.")
        request.intStageID = 100
        ' A stage mismatch gives 002, with "State" where other services say "Stage".
        Check(Soap.Call(GetType(RestartState), "RestartState", request), "002", "WSPCNMovedToAnotherState")
    End Sub

    <Fact>
    Public Sub PreTmaStepsMoveTheTicketAlong()
        Dim ticket = NewTicket(101)
        Check(Soap.Call(GetType(ResubmitToLicensingAuthority), "ResubmitToLicensingAuthority", New ResubmitToLicensingAuthorityRequestInfo With {
            .intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 101, .dtEventDateTime = Now, .strNotes = "VQ4 again"}), "000", "Resubmitted to the licensing authority.")
        ' Resubmitting moves the ticket from 101 to 102.
        Assert.Equal(102, Stage(ticket))

        Check(Soap.Call(GetType(ReturnToNTO), "ReturnToNTO", New ReturnToNTORequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 102,
            .dtEventDateTime = Now, .nvOwnerName = "Rita Return", .nvOwnerAddress1 = "9 Close", .nvOwnerAddress2 = "", .nvOwnerAddress3 = "", .nvOwnerAddress4 = "",
            .nvOwnerAddress5 = "", .nvOwnerPostCode = "QR3 4ST", .nvOwnerCountry = "UK", .strNotes = "Back to NTO", .monAdditionalCharge = 10D}), "000", "PCN returned to notice to owner.")
        Assert.Equal(101, Stage(ticket))
        ' Returning to notice to owner moves the ticket back to 101, adds the 10 charge to the 70
        ' balance to give 80, and makes the new owner the category 1 contact.
        Assert.Equal(80D, CDec(Col(ticket, "mon_Balance")))
        Assert.Equal("Rita Return", Contact("Ticket", ticket, 1, "nv_ContactName"))

        ' The stage is forced to 103 directly, because debt registration starts there.
        Db.Scalar("UPDATE tbl_Ticket SET int_StageID = 103 WHERE int_TicketID = @p0", ticket)
        Dim debt As New DebtRegistrationConfirmedRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 103, .dtEventDateTime = Now, .strNotes = "TEC"}
        Check(Soap.Call(GetType(DebtRegistrationConfirmed), "DebtRegistrationConfirmed", debt), "000", "Debt registration confirmed.")
        Assert.Equal(104, Stage(ticket))
        Check(Soap.Call(GetType(WarrantRequestConfirmed), "WarrantRequestConfirmed", New WarrantRequestConfirmedRequestInfo With {.intAttendantId = 1,
            .intTicketID = CInt(ticket), .intStageID = 104, .dtEventDateTime = Now, .strNotes = "Warrant"}), "000", "Warrant request confirmed.")
        Assert.Equal(111, Stage(ticket))
        Check(Soap.Call(GetType(WarrantIssuedBailiffInstr), "WarrantIssuedBailiffInstr", New WarrantIssuedBailiffInstrRequestInfo With {.intAttendantId = 1,
            .intTicketID = CInt(ticket), .intStageID = 111, .intBailiffID = 4, .dtEventDateTime = Now, .strNotes = "Bailiff"}), "000", "Warrant issued and bailiff instructed.")
        ' The chain goes 103 to 104, to 111 on the warrant request, and to 106 on issue, where the
        ' bailiff id 4 is stored.
        Assert.Equal(106, Stage(ticket))
        Assert.Equal(4, CInt(Col(ticket, "int_BailiffID")))

        ' Debt registration: 002 when moved meanwhile, 001 when cancelled, 100 when not allowed from the stage.
        Check(Soap.Call(GetType(DebtRegistrationConfirmed), "DebtRegistrationConfirmed", debt), "002")
        debt.intTicketID = CInt(NewTicket(120))
        debt.intStageID = 120
        Check(Soap.Call(GetType(DebtRegistrationConfirmed), "DebtRegistrationConfirmed", debt), "100")
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", debt.intTicketID)
        ' The ticket is still at 120, yet 001 is returned instead of 100, so cancellation is
        ' checked before the stage rule.
        Check(Soap.Call(GetType(DebtRegistrationConfirmed), "DebtRegistrationConfirmed", debt), "001")
    End Sub

    <Fact>
    Public Sub SetPcnToAlternateStageMovesToAnAllowedStage()
        Dim ticket = NewTicket(100)
        Dim request As New SetPCNToAlternateStageRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 100, .dtEventDateTime = Now,
            .strNotes = "Alternate", .nvStatus = "Alternate", .intNextStageID = 101, .bitSaveStageID = True, .dtNextStageDate = New Date(2030, 3, 4),
            .nvOperation = "SetStage", .monAmount = 5D, .nvLocaleID = "en-GB", .nvDesc = "Set"}
        Check(Soap.Call(GetType(SetPCNToAlternateStage), "SetPCNToAlternateStage", request), "000", "PCN moved to Notice to owner.")
        Assert.Equal(101, Stage(ticket))
        ' The ticket moves from 100 to 101, and monAmount 5 is added to the 70 balance to give 75.
        ' Resending with stage 100 gives 001, and asking for 106 from 101 gives 002.
        Assert.Equal(75D, CDec(Col(ticket, "mon_Balance")))
        Check(Soap.Call(GetType(SetPCNToAlternateStage), "SetPCNToAlternateStage", request), "001")
        request.intStageID = 101
        request.intNextStageID = 106
        Check(Soap.Call(GetType(SetPCNToAlternateStage), "SetPCNToAlternateStage", request), "002")
    End Sub

    <Fact>
    Public Sub SetPcnToAlternateStageAdjustsTheCode12ChargeAndClosesOnZeroBalance()
        ' The ticket starts with amount 70 and balance 60. With bitSaveStageID false it stays at
        ' 101 even though 103 is named as the next stage.
        Dim ticket = NewTicket(101, amount:=70D, balance:=60D)
        Dim request As New SetPCNToAlternateStageRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 101, .dtEventDateTime = Now,
            .strNotes = "Code 12", .nvStatus = "Code 12", .intNextStageID = 103, .bitSaveStageID = False, .dtNextStageDate = New Date(2030, 3, 4), .nvCode12Charge = 50D, .nvLocaleID = "en-GB", .nvDesc = "Set"}
        Check(Soap.Call(GetType(SetPCNToAlternateStage), "SetPCNToAlternateStage", request), "000")
        Assert.Equal(101, Stage(ticket))
        ' A Code 12 charge of 50 sets the amount to 50 and lowers the balance by the 20
        ' difference, from 60 to 40, with the adjusted flag set. All three values are folded into
        ' one string so a single comparison checks them.
        Assert.Equal("50|40|1", Db.Scalar("SELECT CONCAT_WS('|', FORMAT(mon_Amount, 0), FORMAT(mon_Balance, 0), bit_AdjustedCharge + 0) FROM tbl_Ticket WHERE int_TicketID = @p0", ticket))
        request.nvCode12Charge = 0D : request.bitClearAdjustCharge = True
        Check(Soap.Call(GetType(SetPCNToAlternateStage), "SetPCNToAlternateStage", request), "000")
        ' bitClearAdjustCharge restores the original 70 and 60 and clears the flag.
        Assert.Equal("70|60|0", Db.Scalar("SELECT CONCAT_WS('|', FORMAT(mon_Amount, 0), FORMAT(mon_Balance, 0), bit_AdjustedCharge + 0) FROM tbl_Ticket WHERE int_TicketID = @p0", ticket))
        request.nvCode12Charge = 10D : request.bitClearAdjustCharge = False : request.bitCloseOnZeroBalance = True : request.bitSaveStageID = True
        Check(Soap.Call(GetType(SetPCNToAlternateStage), "SetPCNToAlternateStage", request), "000", "PCN moved to Closed.")
        ' A 10 charge cuts the balance by 60, to 0. With bitCloseOnZeroBalance the ticket is
        ' closed at 109 instead of going to 103.
        Assert.Equal(109, Stage(ticket))
        Assert.Equal(0D, CDec(Col(ticket, "mon_Balance")))
    End Sub

    <Fact>
    Public Sub StateMachineMovesTicketsWhoseTimeIsUp()
        Dim ticket = NewTicket(100)
        Dim request As New stateMachineEngineRequestInfo With {.nvOperation = "changeState", .intTicketID = CInt(ticket), .intStageID = 100,
            .dtNextStageDate = New Date(2030, 7, 8), .monAdditionalChargeTicket = 15D, .dtEventDateTime = Now}
        ' The ticket moves from 100 to 101, and the 15 additional charge lifts the balance from 70
        ' to 85.
        Check(Soap.Call(GetType(StateMachineEngine), "changeState", request), "000")
        Assert.Equal(101, Stage(ticket))
        Assert.Equal(85D, CDec(Col(ticket, "mon_Balance")))
        ' No code is mapped here: the error number and the procedure's text come back as they are.
        Check(Soap.Call(GetType(StateMachineEngine), "changeState", request), "50000", "001")
    End Sub

    <Fact>
    Public Sub WriteOffAndReturnFromWriteOff()
        Dim ticket = NewTicket(103)
        ' The next stage date is set directly so the return from write-off has a stored date to
        ' compare against.
        Db.Scalar("UPDATE tbl_Ticket SET dt_NextStageDate = '2030-01-01' WHERE int_TicketID = @p0", ticket)
        Dim off As New WriteOffRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 103, .dtEventDateTime = Now, .strNotes = "Gone away",
            .monAmountOwned = "70.00", .monAmountPaid = "0.00", .nvLocaleID = "en-GB"}
        ' Writing off moves the ticket from 103 to 107. Repeating with stage 103 gives 002.
        Check(Soap.Call(GetType(WriteOff), "dr", off), "000", "PCN written off.")
        Assert.Equal(107, Stage(ticket))
        Check(Soap.Call(GetType(WriteOff), "dr", off), "002", "WSFinishStateMovedState")

        Dim back As New ReturnFromWriteOffRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 107, .dtEventDateTime = Now,
            .strNotes = "Found", .monAmountOwned = "70.00", .monAmountPaid = "0.00", .dtNextStageDate = New Date(2029, 1, 1)}
        ' A next stage date earlier than the one stored before the write-off is refused with 003.
        ' A later one brings the ticket back to 103 and is stored.
        Check(Soap.Call(GetType(ReturnFromWriteOff), "ReturnFromWriteOff", back), "003")
        back.dtNextStageDate = New Date(2030, 2, 1)
        Check(Soap.Call(GetType(ReturnFromWriteOff), "ReturnFromWriteOff", back), "000", "PCN returned from write-off.")
        Assert.Equal(103, Stage(ticket))
        Assert.Equal(New Date(2030, 2, 1), CDate(Col(ticket, "dt_NextStageDate")))
    End Sub

    <Fact>
    Public Sub TicketsServedATma2004NoticeAreCancelledClosedAndWrittenOff()
        ' Four tickets are issued through the real service. The letter merge over their ids is
        ' expected to report 4 in ErrorMessage, and afterwards every ticket is treated as being at
        ' stage 400.
        Dim tickets = {Issue(), Issue(), Issue(), Issue()}
        Assert.Equal("4", LettersTests.Merge("NTOTMA2004", String.Join(",", tickets)).ErrorMessage)
        Check(Cancel(tickets(0), 400), "000")
        Check(Soap.Call(GetType(CancelAndSendLetter), "cancelAndSendLetter", New cancelAndSendLetterRequestInfo With {.intTicketID = CInt(tickets(1)),
            .intAttendantID = 1, .dtEventDateTime = Now, .intStageID = 400, .strDriverName = "Dan Driver", .nvLocaleID = "en-GB"}), "000")
        Check(Finish(tickets(2), 400), "000")
        ' From 400, cancel leads to 108, cancel with letter to 110 even without a driver address,
        ' and finish to 109.
        Assert.Equal({108, 110, 109}, tickets.Take(3).Select(Function(t) Stage(t)).ToArray())

        Check(Soap.Call(GetType(WriteOff), "dr", New WriteOffRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(tickets(3)), .intStageID = 400,
            .dtEventDateTime = Now, .strNotes = "Gone away", .monAmountOwned = "70.00", .monAmountPaid = "0.00", .nvLocaleID = "en-GB"}), "000")
        Assert.Equal(107, Stage(tickets(3)))
        Check(Soap.Call(GetType(ReturnFromWriteOff), "ReturnFromWriteOff", New ReturnFromWriteOffRequestInfo With {.intAttendantId = 1,
            .intTicketID = CInt(tickets(3)), .intStageID = 107, .dtEventDateTime = Now, .strNotes = "Found", .dtNextStageDate = Now.AddDays(28)}), "000")
        ' A ticket written off from 400 returns to 400, not to 103.
        Assert.Equal(400, Stage(tickets(3)))
    End Sub

End Class
