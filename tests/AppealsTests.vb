Imports System.Reflection
Imports torriZa

''' <summary>Appeals, representations, statutory declarations, hearings and court files (pre-TMA and TMA 2004).</summary>
Public Class AppealsTests

    Private Shared Function NewTicket(ByVal stage As Integer, Optional ByVal cancelled As Boolean = False) As Long
        Return Db.Insert("INSERT INTO tbl_Ticket (nv_PCNNumber, int_OrganisationID, int_StageID, bit_Cancelled) VALUES ('APPEAL', 1, @p0, @p1)", stage, cancelled)
    End Function

    Private Shared Function StageOf(ByVal ticket As Long) As Integer
        Return CInt(Db.Scalar("SELECT int_StageID FROM tbl_Ticket WHERE int_TicketID = @p0", ticket))
    End Function

    Private Shared Function StageName(ByVal stage As Integer) As String
        Return CStr(Db.Scalar("SELECT nv_StageName FROM tbl_Stage WHERE int_StageID = @p0", stage))
    End Function

    ''' <summary>
    ''' Looks the property up by name without regard to case, so a name such as "intnewStageID"
    ''' matches the request class whatever its casing. A name the request type lacks is skipped
    ''' without error. That lets Act set the same common fields on every request type, but it also
    ''' means a misspelt name in a test changes nothing instead of failing.
    ''' </summary>
    Private Shared Sub SetValue(ByVal request As Object, ByVal name As String, ByVal value As Object)
        Dim p = request.GetType().GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If p IsNot Nothing Then p.SetValue(request, value)
    End Sub

    ''' <summary>Calls an action web method on a ticket, sending stage as the stage the user saw; more values in pairs (name, value).</summary>
    Private Shared Function Act(ByVal service As Type, ByVal method As String, ByVal ticket As Long, ByVal stage As Integer, ByVal ParamArray more() As Object) As Object
        ' Builds the request from the type of the named web method's first parameter, so each
        ' method gets its own request class without the test naming it. The method name must match
        ' exactly, because GetMethod is case-sensitive here, and it must not be overloaded.
        Dim request = Activator.CreateInstance(service.GetMethod(method).GetParameters()(0).ParameterType)
        ' Common fields come first so that any (name, value) pairs in more, set afterwards,
        ' override them.
        SetValue(request, "intAttendantID", 1)
        SetValue(request, "intTicketID", CInt(ticket))
        ' The server compares this stage with the ticket's real stage; the rules tests send a
        ' stale or a matching value on purpose.
        SetValue(request, "intStageID", stage)
        SetValue(request, "dtEventDateTime", Now)
        ' Moves looks for exactly this note text in tbl_Notes.
        SetValue(request, "strNotes", "appeal note")
        SetValue(request, "nvCaseNumber", "")
        ' Reads more as pairs: more(0) is a property name and more(1) its value, and so on. An odd
        ' count makes more(i + 1) run past the end of the array.
        For i As Integer = 0 To more.Length - 1 Step 2
            SetValue(request, CStr(more(i)), more(i + 1))
        Next
        ' The result is typed Object, so callers read ErrorCode and ErrorMessage late-bound.
        Return Soap.Call(service, method, request)
    End Function

    ''' <summary>Moves a new ticket from one stage to the next through a web method; checks the answer, the stage and the event with its notes.</summary>
    Private Shared Function Moves(ByVal service As Type, ByVal method As String, ByVal fromStage As Integer, ByVal toStage As Integer, ByVal ParamArray more() As Object) As Long
        ' Each call inserts its own ticket, so tests that call Moves several times share no state
        ' between cases.
        Dim ticket = NewTicket(fromStage)
        Dim response = Act(service, method, ticket, fromStage, more)
        ' "000" is the success code. On success, ErrorMessage carries the name of the new stage,
        ' which is why it is compared with StageName(toStage).
        Assert.Equal("000", CStr(response.ErrorCode))
        Assert.Equal(StageName(toStage), CStr(response.ErrorMessage))
        Assert.Equal(toStage, StageOf(ticket))
        ' Exactly one event must exist whose from and to stages match and which is joined to a
        ' note with Act's text. A missing note, a second event or a wrong from stage would change
        ' the count away from 1.
        Assert.Equal(1L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_Event e JOIN tbl_Notes n ON n.int_EventID = e.int_EventID " &
            "WHERE e.nv_ObjectType = 'Ticket' AND e.int_ObjectID = @p0 AND e.int_FromStageID = @p1 AND e.int_ToStageID = @p2 AND n.nt_Notes = 'appeal note'", ticket, fromStage, toStage)))
        Return ticket
    End Function

    ''' <summary>
    ''' Only tbl_Appeal and tbl_StatDec get their own key column; any other table name falls through
    ''' to int_RepresentationID. Ordering by that key in descending order with LIMIT 1 returns the
    ''' newest row when a ticket has several. The table name is joined into the SQL text, so callers
    ''' pass only these fixed names.
    ''' </summary>
    Private Shared Function Status(ByVal table As String, ByVal ticket As Long) As String
        Dim key = If(table = "tbl_Appeal", "int_AppealID", If(table = "tbl_StatDec", "int_StatDecID", "int_RepresentationID"))
        Return CStr(Db.Scalar("SELECT nv_Status FROM " & table & " WHERE int_TicketID = @p0 ORDER BY " & key & " DESC LIMIT 1", ticket))
    End Function

    ' ---- pre-TMA ----

    <Fact>
    Public Sub MarkInRepresentationOpensARepresentation()
        ' Worked case: the ticket starts at 300 and is sent with 300 as the stage seen. The test
        ' expects stage 301 and a representation row with status "Received".
        Dim t = Moves(GetType(MarkInRepresentation), "MarkInRepresentation", 300, 301)
        Assert.Equal("Received", Status("tbl_Representation", t))
    End Sub

    <Fact>
    Public Sub NoticesOfAcceptanceAndRejectionCloseTheRepresentation()
        ' The web method name "NoticeOfacceptance" differs from its type name; Act finds it by
        ' that exact spelling. Two separate tickets both start at 301, one ending at 302 and the
        ' other at 303.
        Dim t = Moves(GetType(MarkNoticeOfAcceptanceReady), "NoticeOfacceptance", 301, 302)
        Assert.Equal("Accepted", Status("tbl_Representation", t))
        t = Moves(GetType(MarkNoticeOfRejectionReady), "MarkNoticeOfRejectionReady", 301, 303)
        Assert.Equal("Rejected", Status("tbl_Representation", t))
    End Sub

    <Fact>
    Public Sub MarkInAppealLodgesAnAppeal()
        Dim t = Moves(GetType(MarkInAppeal), "MarkInAppeal", 303, 304)
        Assert.Equal("Lodged", Status("tbl_Appeal", t))
    End Sub

    <Fact>
    Public Sub AppealContestedNotContestedAndPostponed()
        Assert.Equal("Contested", Status("tbl_Appeal", Moves(GetType(AppealContested), "AppealContested", 304, 305)))
        Assert.Equal("Not contested", Status("tbl_Appeal", Moves(GetType(AppealNotContested), "AppealNotContested", 304, 306)))
        Assert.Equal("Postponement requested", Status("tbl_Appeal", Moves(GetType(AppealPostponementRequest), "AppealPostponementRequest", 305, 307)))
    End Sub

    <Fact>
    Public Sub AddHearingDateRecordsTheHearing()
        ' The ticket stays at 305 after this action, so Moves, which demands a stage change and a
        ' from/to event, is not used and the checks are made directly.
        Dim t = NewTicket(305)
        ' The hearing date is passed as a nullable Date; the case number pair overrides Act's
        ' empty default.
        Dim response = Act(GetType(AddHearingDate), "AddHearingDate", t, 305, "nvCaseNumber", "CASE-1", "dtHearingDate", New Date?(New Date(2031, 3, 4)))
        Assert.Equal("000", CStr(response.ErrorCode))
        Assert.Equal(305, StageOf(t))
        Assert.Equal("CASE-1", Db.Scalar("SELECT nv_CaseNumber FROM tbl_HearingDate WHERE int_TicketID = @p0 AND dt_HearingDate = '2031-03-04'", t))
    End Sub

    <Fact>
    Public Sub AppealAllowedRefusedAndWithdrawnCloseTheAppeal()
        ' The extra pair sets bitLetter. The check that follows finds the appeal only once
        ' dt_Closed has been set, and bit_Letter is read back as an unsigned 1.
        Dim t = Moves(GetType(AppealAllowed), "MarkAppealAcceptanceReady", 305, 308, "bitLetter", True)
        Assert.Equal("Allowed", Status("tbl_Appeal", t))
        Assert.Equal(1UL, Convert.ToUInt64(Db.Scalar("SELECT bit_Letter FROM tbl_Appeal WHERE int_TicketID = @p0 AND dt_Closed IS NOT NULL", t)))
        Assert.Equal("Refused", Status("tbl_Appeal", Moves(GetType(AppealRefused), "MarkAppealRejectionReady", 305, 309)))
        ' "dv" is the web method name on MarkAppealWithdrawn, used as it stands.
        Assert.Equal("Withdrawn", Status("tbl_Appeal", Moves(GetType(MarkAppealWithdrawn), "dv", 307, 310)))
    End Sub

    <Fact>
    Public Sub StatutoryDeclarationReceivedInAndOutOfTime()
        ' Amounts are sent as strings and read back as the decimal 60. The assigned user is
        ' checked on tbl_Ticket, not on the declaration row.
        Dim t = Moves(GetType(MarkStatutoryDecReceived), "cw", 300, 311, "intUserAssignedTo", 1, "monAmountOwned", "60.00", "monAmountPaid", "10.00")
        Assert.Equal(60D, Convert.ToDecimal(Db.Scalar("SELECT mon_AmountOwned FROM tbl_StatDec WHERE int_TicketID = @p0", t)))
        Assert.Equal(1, CInt(Db.Scalar("SELECT int_AssignedTo FROM tbl_Ticket WHERE int_TicketID = @p0", t)))
        ' Same action and the same start stage 300 as above, but with bitOutOfTime True the ticket
        ' goes to 312 instead of 311, so the flag chooses the target stage.
        t = Moves(GetType(MarkStatutoryDecReceived), "cw", 300, 312, "bitOutOfTime", True, "monAmountOwned", "60", "monAmountPaid", "0")
        Assert.Equal(1UL, Convert.ToUInt64(Db.Scalar("SELECT bit_OutOfTime FROM tbl_StatDec WHERE int_TicketID = @p0", t)))
    End Sub

    <Fact>
    Public Sub StatDecAcceptedAndRejected()
        ' Declarations at 311 go to 313 or 314; those at 312 (out of time) go to 315 or 316.
        Assert.Equal("Accepted", Status("tbl_StatDec", Moves(GetType(MarkStatDecAccepted), "MarkStatDecAccepted", 311, 313)))
        Assert.Equal("Rejected", Status("tbl_StatDec", Moves(GetType(MarkStatDecRejected), "co", 311, 314)))
        Assert.Equal("Out of time accepted", Status("tbl_StatDec", Moves(GetType(MarkStatDecOOTAccepted), "MarkStatDecOOTAccepted", 312, 315)))
        Assert.Equal("Out of time rejected", Status("tbl_StatDec", Moves(GetType(MarkStatDecOOTRejected), "MarkStatDecOOTRejected", 312, 316)))
    End Sub

    <Fact>
    Public Sub ReturnFromStatDecRejectedGoesBackWhereTheDeclarationCameIn()
        ' The history is built by real calls rather than by NewTicket(314), so the declaration row
        ' and events exist for the return action to act on.
        Dim t = NewTicket(300)
        Assert.Equal("000", CStr(Act(GetType(MarkStatutoryDecReceived), "cw", t, 300, "monAmountOwned", "60", "monAmountPaid", "0").ErrorCode))
        Assert.Equal("000", CStr(Act(GetType(MarkStatDecRejected), "co", t, 311).ErrorCode))
        ' 314 is the stage the rejection above produced. The return is expected to land on 300,
        ' the stage the ticket held before the declaration, and to close the declaration.
        Dim response = Act(GetType(ReturnFromStatDecRejected), "ReturnFromStatDecRejected", t, 314)
        Assert.Equal("000", CStr(response.ErrorCode))
        Assert.Equal(300, StageOf(t))
        Assert.NotNull(Db.Scalar("SELECT dt_Closed FROM tbl_StatDec WHERE int_TicketID = @p0", t))
    End Sub

    ' ---- TMA 2004 ----

    <Fact>
    Public Sub InformalRepresentationReceivedKeepsTheDriver()
        ' Driver details and the assigned user ride in as extra pairs; the row is then found by
        ' type 'Informal' and the driver name.
        Dim t = Moves(GetType(MarkInformalRepresentationReceivedTMA2004), "MarkInformalRepresentationReceivedTMA2004", 350, 351,
            "strDriverName", "D Driver", "strDriverPostcode", "AB1 2CD", "intUserAssignedTo", 1)
        Assert.Equal("AB1 2CD", Db.Scalar("SELECT nv_DriverPostcode FROM tbl_Representation WHERE int_TicketID = @p0 AND nv_Type = 'Informal' AND nv_DriverName = 'D Driver'", t))
    End Sub

    <Fact>
    Public Sub InformalRepresentationAcknowledgedAcceptedAndRejected()
        ' This request uses "intAssignedTo" where others use "intUserAssignedTo"; SetValue skips
        ' whichever name the request type does not have.
        Dim t = Moves(GetType(MarkInRepresentationWithAcknowledgementTMA2004), "MarkInRepresentationWithAcknowledgementTMA2004", 350, 352, "intAssignedTo", 1)
        Assert.Equal(1UL, Convert.ToUInt64(Db.Scalar("SELECT bit_Acknowledged FROM tbl_Representation WHERE int_TicketID = @p0", t)))
        ' Acceptance starts from 351 and rejection from 352, each on its own fresh ticket.
        Assert.Equal("Accepted", Status("tbl_Representation", Moves(GetType(MarkInformalRepresentationAcceptedTMA2004), "MarkInformalRepresentationAcceptedTMA2004", 351, 353)))
        Assert.Equal("Rejected", Status("tbl_Representation", Moves(GetType(MarkInformalRepresentationRejectedTMA2004), "MarkInformalRepresentationRejectedTMA2004", 352, 354)))
    End Sub

    <Fact>
    Public Sub FormalRepresentationReceivedAndInRepresentation()
        Dim t = Moves(GetType(MarkFormalRepresentationReceivedTMA2004), "MarkFormalRepresentationReceivedTMA2004", 354, 355, "strDriverName", "F Driver")
        Assert.Equal("Formal", Db.Scalar("SELECT nv_Type FROM tbl_Representation WHERE int_TicketID = @p0 AND nv_DriverName = 'F Driver'", t))
        ' A second route from 350 straight to 356, storing the first address line with the driver.
        t = Moves(GetType(MarkInRepresentationTMA2004), "MarkInRepresentationTMA2004", 350, 356, "strDriverName", "G Driver", "strDriverAddress1", "1 High St")
        Assert.Equal("1 High St", Db.Scalar("SELECT nv_DriverAddress1 FROM tbl_Representation WHERE int_TicketID = @p0 AND nv_DriverName = 'G Driver'", t))
    End Sub

    <Fact>
    Public Sub NoticesOfAcceptanceAndRejectionTMA2004()
        Assert.Equal("Accepted", Status("tbl_Representation", Moves(GetType(WS.MarkNoticeOfAcceptanceReadyTMA2004), "MarkNoticeOfAcceptanceReadyTMA2004", 355, 357)))
        Assert.Equal("Rejected", Status("tbl_Representation", Moves(GetType(MarkNoticeOfRejectionReadyTMA2004), "MarkNoticeOfRejectionReadyTMA2004", 356, 358)))
    End Sub

    <Fact>
    Public Sub AppealLodgedContestedNotContestedAndPostponedTMA2004()
        ' "cv" is the web method name on MarkInAppealTMA2004.
        Assert.Equal("Lodged", Status("tbl_Appeal", Moves(GetType(MarkInAppealTMA2004), "cv", 358, 359)))
        Assert.Equal("Contested", Status("tbl_Appeal", Moves(GetType(AppealContestedTMA2004), "AppealContestedTMA2004", 359, 360)))
        Assert.Equal("Not contested", Status("tbl_Appeal", Moves(GetType(AppealNotContestedTMA2004), "AppealNotContestedTMA2004", 359, 361)))
        Assert.Equal("Postponement requested", Status("tbl_Appeal", Moves(GetType(AppealPostponementRequestTMA2004), "AppealPostponementRequestTMA2004", 360, 362)))
    End Sub

    <Fact>
    Public Sub AddHearingDateTMA2004MovesToTheNewStage()
        ' Unlike the pre-TMA AddHearingDate, this one moves the ticket. The target 363 is sent as
        ' intnewStageID and must equal the toStage that Moves checks.
        Dim t = Moves(GetType(AddHearingDateTMA2004), "AddHearingDateTMA2004", 360, 363, "intnewStageID", 363, "nvCaseNumber", "CASE-2", "dtHearingDate", New Date(2031, 5, 6))
        Assert.Equal("CASE-2", Db.Scalar("SELECT nv_CaseNumber FROM tbl_HearingDate WHERE int_TicketID = @p0 AND dt_HearingDate = '2031-05-06'", t))
    End Sub

    <Fact>
    Public Sub AppealAllowedRefusedAndWithdrawnTMA2004()
        Assert.Equal("Allowed", Status("tbl_Appeal", Moves(GetType(AppealAllowedTMA2004), "MarkAppealAcceptanceReadyTMA2004", 363, 364, "bitLetter", True)))
        Assert.Equal("Refused", Status("tbl_Appeal", Moves(GetType(AppealRefusedTMA2004), "MarkAppealRejectionReadyTMA2004", 360, 365)))
        Assert.Equal("Withdrawn", Status("tbl_Appeal", Moves(GetType(MarkAppealWithdrawnTMA2004), "MarkAppealWithdrawnTMA2004", 362, 366)))
    End Sub

    <Fact>
    Public Sub StatutoryDeclarationsTMA2004()
        Dim t = Moves(GetType(MarkStatutoryDecReceivedTMA2004), "MarkStatutoryDecReceivedTMA2004", 350, 368, "bitOutOfTime", True, "monAmountOwned", "70", "monAmountPaid", "5")
        Assert.Equal(5D, Convert.ToDecimal(Db.Scalar("SELECT mon_AmountPaid FROM tbl_StatDec WHERE int_TicketID = @p0", t)))
        Assert.Equal("Accepted", Status("tbl_StatDec", Moves(GetType(MarkStatDecAcceptedTMA2004), "MarkStatDecAcceptedTMA2004", 367, 369)))
        ' The TMA type exposes the method under the pre-TMA name "MarkStatDecRejected".
        Assert.Equal("Rejected", Status("tbl_StatDec", Moves(GetType(MarkStatDecRejectedTMA2004), "MarkStatDecRejected", 367, 370)))
        Assert.Equal("Out of time accepted", Status("tbl_StatDec", Moves(GetType(MarkStatDecOOTAcceptedTMA2004), "MarkStatDecOOTAcceptedTMA2004", 368, 371)))
        Assert.Equal("Out of time rejected", Status("tbl_StatDec", Moves(GetType(MarkStatDecOOTRejectedTMA2004), "cc", 368, 372)))
        ' NewTicket inserts no declaration row, so the row Status reads here is one written by the
        ' return call, which sends the ticket from 372 back to 350.
        t = Moves(GetType(ReturnFromStatDecRejectedTMA2004), "ReturnFromStatDecRejectedTMA2004", 372, 350, "intnewStageID", 350)
        Assert.Equal("Returned from rejected statutory declaration", Status("tbl_StatDec", t))
    End Sub

    ' ---- from the life cycle: a PCN issued (100) goes into a representation and on to the charge certificate ----

    ''' <summary>Takes the ticket through each (web service, method, stage seen, stage reached) in turn.</summary>
    Private Shared Sub Steps(ByVal ticket As Long, ByVal ParamArray steps() As Tuple(Of Type, String, Integer, Integer))
        ' Each step sends Item3 as the stage seen and requires "000" and stage Item4. Unlike
        ' Moves, there is no stage-name or event check, and the first failed assert stops the
        ' chain.
        For Each [step] In steps
            Assert.Equal("000", CStr(Act([step].Item1, [step].Item2, ticket, [step].Item3).ErrorCode))
            Assert.Equal([step].Item4, StageOf(ticket))
        Next
    End Sub

    <Fact>
    Public Sub APcnGoesIntoARepresentationAgainstTheNoticeToOwner()
        ' The ticket comes from TicketsTests.Issue. The merge must answer "1", and the first step
        ' then sends 101 as the stage seen, so the merge is expected to have left the ticket at
        ' 101.
        Dim t = TicketsTests.Issue()
        Assert.Equal("1", CStr(LettersTests.Merge("NTO", CStr(t)).ErrorMessage))
        Steps(t, Tuple.Create(GetType(MarkInRepresentation), "MarkInRepresentation", 101, 301),
            Tuple.Create(GetType(MarkNoticeOfRejectionReady), "MarkNoticeOfRejectionReady", 301, 303),
            Tuple.Create(GetType(MarkInAppeal), "MarkInAppeal", 303, 304),
            Tuple.Create(GetType(AppealRefused), "MarkAppealRejectionReady", 304, 309))
        ' After the refused appeal at 309, the charge certificate merge must leave the ticket at
        ' 103.
        Assert.Equal("1", CStr(LettersTests.Merge("ChargeCert", CStr(t)).ErrorMessage))
        Assert.Equal(103, StageOf(t))
    End Sub

    <Fact>
    Public Sub APcnGoesIntoAnInformalThenAFormalRepresentationTMA2004()
        Dim t = TicketsTests.Issue()
        ' The TMA chain starts at 100 with no notice merge. It runs through six actions, ending at
        ' 365 before the TMA charge certificate merge takes it to 404.
        Steps(t, Tuple.Create(GetType(MarkInformalRepresentationReceivedTMA2004), "MarkInformalRepresentationReceivedTMA2004", 100, 351),
            Tuple.Create(GetType(MarkInformalRepresentationRejectedTMA2004), "MarkInformalRepresentationRejectedTMA2004", 351, 354),
            Tuple.Create(GetType(MarkFormalRepresentationReceivedTMA2004), "MarkFormalRepresentationReceivedTMA2004", 354, 355),
            Tuple.Create(GetType(MarkNoticeOfRejectionReadyTMA2004), "MarkNoticeOfRejectionReadyTMA2004", 355, 358),
            Tuple.Create(GetType(MarkInAppealTMA2004), "cv", 358, 359),
            Tuple.Create(GetType(AppealRefusedTMA2004), "MarkAppealRejectionReadyTMA2004", 359, 365))
        Assert.Equal("1", CStr(LettersTests.Merge("ChargeCertTMA2004", CStr(t)).ErrorMessage))
        Assert.Equal(404, StageOf(t))
    End Sub

    ' ---- court ----

    <Fact>
    Public Sub AddCourtFileAddsThenReplacesTheFile()
        ' A fresh GUID in the file name keeps this test's rows apart from those left by earlier
        ' runs.
        Dim name = "court-" & Guid.NewGuid().ToString("N") & ".csv"
        ' Uploads the same file name twice, first 3 bytes and then 2, to show that the second call
        ' replaces the first.
        For Each bytes In {New Byte() {1, 2, 3}, New Byte() {4, 5}}
            Dim request As New AddCourtFileRequestInfo With {.intAttendantID = 1, .intMenuID = 1, .intEZoneId = 1, .nv_FileName = name,
                .int_TicketCount = bytes.Length, .dt_CaseHearingDate = New Date(2031, 7, 8), .bi_FileData = bytes}
            ' Court calls use typed request and response classes directly rather than Act, since
            ' the fields differ from the ticket actions.
            Dim response As AddCourtFileResponseInfo = Soap.Call(GetType(AddCourtFile), "AddCourtFile", request)
            Assert.Equal("000", response.ErrorCode)
            ' On success, ErrorMessage carries the id of the court file row, read back by file
            ' name.
            Assert.Equal(CStr(Db.Scalar("SELECT int_CourtFileID FROM tbl_CourtFile WHERE nv_FileName = @p0", name)), response.ErrorMessage)
        Next
        ' One row after two uploads, and a length of 2, show that the row now holds the second
        ' upload's data.
        Assert.Equal(1L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_CourtFile WHERE nv_FileName = @p0 AND dt_CaseHearingDate = '2031-07-08'", name)))
        Assert.Equal(2L, Convert.ToInt64(Db.Scalar("SELECT LENGTH(bi_FileData) FROM tbl_CourtFile WHERE nv_FileName = @p0", name)))
    End Sub

    <Fact>
    Public Sub CourtResultMovesTheTicketAndMapsItsErrors()
        ' Worked case: a ticket at 305 with result 2 moves to 318, the message names the decision
        ' and the result id is stored.
        Dim t = NewTicket(305)
        Dim request As New CourtResultObjectRequestInfo With {.intTicketID = CInt(t), .intAttendantID = 1, .strNotes = "court", .intResultID = 2, .nvLocaleID = "en-GB"}
        Dim response As CourtResultObjectResponseInfo = Soap.Call(GetType(CourtResult), "ct", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Decided for the council", response.ErrorMessage)
        Assert.Equal(318, StageOf(t))
        Assert.Equal(2, CInt(Db.Scalar("SELECT int_ResultID FROM tbl_CourtResult WHERE int_TicketID = @p0", t)))

        ' Repeating the same request at 318 gives "002" with its own message text.
        response = Soap.Call(GetType(CourtResult), "ct", request)   ' no result may follow stage 318
        Assert.Equal("002", response.ErrorCode)
        Assert.Equal("WSCourtResultError2", response.ErrorMessage)
        ' With the ticket still at 318, an unknown result id gives "003", not "002", so the
        ' unknown-result answer comes before the stage check.
        request.intResultID = 99
        Assert.Equal("003", CType(Soap.Call(GetType(CourtResult), "ct", request), CourtResultObjectResponseInfo).ErrorCode)
        ' A cancelled ticket at 305 with result reset to 2 gives "001"; the reset keeps the
        ' cancelled flag as the only difference from the first call.
        request.intTicketID = CInt(NewTicket(305, True))
        request.intResultID = 2
        Assert.Equal("001", CType(Soap.Call(GetType(CourtResult), "ct", request), CourtResultObjectResponseInfo).ErrorCode)
    End Sub

    ' ---- rules ----

    <Fact>
    Public Sub CancelledMovedAndNotAllowedAreRefused()
        ' Three refusals, checked in this order: a cancelled ticket gives "001", a stale stage
        ' seen gives "002", and a matching stage where the action is not allowed gives "100".
        Dim cancelled = Act(GetType(MarkInAppeal), "MarkInAppeal", NewTicket(303, True), 303)
        Assert.Equal("001", CStr(cancelled.ErrorCode))
        Assert.StartsWith("This PVT has been cancelled by another user", CStr(cancelled.ErrorMessage))

        Dim t = NewTicket(300)
        ' The ticket is really at 300 but the caller claims 303.
        Dim moved = Act(GetType(MarkInAppeal), "MarkInAppeal", t, 303)
        Assert.Equal("002", CStr(moved.ErrorCode))
        Assert.StartsWith("This action is not now permitted on this PVT", CStr(moved.ErrorMessage))

        ' The stage seen now matches, yet the action is refused. The ticket stays at 300 and no
        ' appeal row is written.
        Dim notAllowed = Act(GetType(MarkInAppeal), "MarkInAppeal", t, 300)
        Assert.Equal("100", CStr(notAllowed.ErrorCode))
        Assert.StartsWith("This operation is not permitted on this PVT", CStr(notAllowed.ErrorMessage))
        Assert.Equal(300, StageOf(t))
        Assert.Equal(0L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_Appeal WHERE int_TicketID = @p0", t)))
    End Sub

    <Fact>
    Public Sub MovedIsReportedWithTheCodeEachTMA2004CallerMaps()
        ' The same stale stage gives "001" from the received action but "002" from the rejected
        ' one, so the code for a moved ticket depends on the web method called. In both cases the
        ' ticket stays at 354.
        Dim t = NewTicket(354)
        Dim received = Act(GetType(MarkInformalRepresentationReceivedTMA2004), "MarkInformalRepresentationReceivedTMA2004", t, 350)
        Assert.Equal("001", CStr(received.ErrorCode))
        Assert.StartsWith("This action is not now permitted on this PVT", CStr(received.ErrorMessage))
        Dim rejected = Act(GetType(MarkInformalRepresentationRejectedTMA2004), "MarkInformalRepresentationRejectedTMA2004", t, 351)
        Assert.Equal("002", CStr(rejected.ErrorCode))
        Assert.Equal(354, StageOf(t))
    End Sub

    <Fact>
    Public Sub EvidencePackRecordsThePackWithItsDocumentAndChecksTheStages()
        Dim t = NewTicket(304)
        ' Evidence flags A and C are stored together as "AC". The attachment is sent as Base64 and
        ' stored as its 3 raw bytes, and bitSaveStageID lets the ticket move to intNextStageID.
        Dim response As EvidencePackResponseInfo = Act(GetType(EvidencePack), "EvidencePack", t, 304, "intNextStageID", 305, "bitSaveStageID", True,
            "bitEvidA", True, "bitEvidC", True, "nvCaseNumber", "C-1", "binAttachement", Convert.ToBase64String(New Byte() {1, 2, 3}), "nvOriginalFileName", "pack.pdf")
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(305, StageOf(t))
        Assert.Equal("AC", Db.Scalar("SELECT nv_Evidence FROM tbl_EvidencePack WHERE int_TicketID = @p0 AND nv_CaseNumber = 'C-1'", t))
        Assert.Equal(3L, Convert.ToInt64(Db.Scalar("SELECT LENGTH(bin_Attachment) FROM tbl_ObjectAttachment WHERE int_ObjectID = @p0 AND nv_OriginalFileName = 'pack.pdf'", t)))

        ' A stale stage seen of 304 gives "001" here, not the "002" that MarkInAppeal returns.
        Dim moved As EvidencePackResponseInfo = Act(GetType(EvidencePack), "EvidencePack", t, 304)
        Assert.Equal("001", moved.ErrorCode)
        ' The stage seen matches 305, but the next stage 300 is refused with "100" and the ticket
        ' stays at 305.
        Dim notAllowed As EvidencePackResponseInfo = Act(GetType(EvidencePack), "EvidencePack", t, 305, "intNextStageID", 300, "bitSaveStageID", True)
        Assert.Equal("100", notAllowed.ErrorCode)
        Assert.Equal(305, StageOf(t))
    End Sub

End Class
