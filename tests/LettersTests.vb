Imports torriZa

''' <summary>Letters out and in, the mail merge runs that print them, and automated printing.</summary>
Public Class LettersTests

    ''' <summary>
    ''' The letter body every request carries: the UTF-8 bytes of the word "letter", Base64-encoded.
    ''' Later queries compare stored data with the plain text 'letter', so the services are expected
    ''' to decode the Base64 before saving it.
    ''' </summary>
    Private Shared ReadOnly Document As String = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("letter"))

    Private Shared Function Ticket(ByVal stage As Integer) As Long
        ' Inserts a ticket for organisation 1 at the given stage. Its PCN number is "LT" plus the
        ' first ten hex digits of a new GUID, so tickets from repeated runs do not clash. The
        ' returned value is used as the ticket id in every later query and request.
        Return Db.Insert("INSERT INTO tbl_Ticket (nv_PCNNumber, int_OrganisationID, int_StageID) VALUES (@p0, 1, @p1)", "LT" & Guid.NewGuid().ToString("N").Substring(0, 10), stage)
    End Function

    Private Shared Function Permit(ByVal stage As Integer) As Long
        ' Unlike Ticket, every permit gets the same number 'PE-L', so permits can be told apart
        ' only by the id this returns.
        Return Db.Insert("INSERT INTO tbl_Permit (nv_PermitNumber, int_OrganisationID, int_StageID) VALUES ('PE-L', 1, @p0)", stage)
    End Function

    Private Shared Function StageOf(ByVal table As String, ByVal id As Long) As Integer
        ' Builds the table and id column names from one word: "Permit" gives tbl_Permit and
        ' int_PermitID. The word is joined into the SQL text, so callers here pass only the
        ' literals "Ticket" or "Permit".
        Return CInt(Db.Scalar("SELECT int_StageID FROM tbl_" & table & " WHERE int_" & table & "ID = @p0", id))
    End Function

    ''' <summary>Asserts success and returns the response's message.</summary>
    Private Shared Function Ok(ByVal response As Object) As String
        ' The response is typed Object, so ErrorCode and ErrorMessage are bound late, at run time;
        ' any response type exposing those two members works here. "000" is the success code. On
        ' failure, the assertion text shows the code and the message together.
        Assert.True(response.ErrorCode = "000", response.ErrorCode & ": " & response.ErrorMessage)
        ' On success the message field carries the result rather than an error text: a new event
        ' id for letter calls, a count for merges, or the saved XML for configuration. Callers
        ' parse it accordingly.
        Return response.ErrorMessage
    End Function

    ''' <summary>A request with every text empty (as clients send them), a letter's usual details, then the name, value pairs given.</summary>
    Private Shared Function Req(Of T As New)(ByVal ParamArray values() As Object) As T
        ' The New constraint lets any request type with a parameterless constructor be built here.
        Dim r As New T()
        For Each p In GetType(T).GetProperties()
            ' Every writable String property starts as "" rather than Nothing, so properties a
            ' test never names still reach the service as empty text.
            If p.PropertyType Is GetType(String) AndAlso p.CanWrite Then p.SetValue(r, "")
        Next
        ' Flattened pairs: even positions hold property names and odd positions hold their values.
        ' The caller's ParamArray follows the same layout, so it must hold an even number of
        ' items, or the value lookup below reads past the end.
        Dim defaults() As Object = {"intAttendantId", 1, "dtEventDateTime", Now, "nvCorrespondenceName", "A Driver", "nvCorrespondenceAddr1", "1 High Street",
            "nvCorrespondencePostCode", "AB1 2CD", "nvSignatoryName", "P Officer", "nvOriginalFileName", "letter.docx", "VBStoredData", Document,
            "intStoredMIMEType", 1, "intOutputMIMEType", 2, "ntxtEventNotes", "Letter sent", "ntxtLetterContent", "Dear driver"}
        ' Defaults are applied first and the caller's pairs second, so a caller pair overwrites a
        ' default of the same name. For example, passing "intStageID", 701 sets that property,
        ' while the defaults still fill the correspondence fields.
        For Each pairs In {defaults, values}
            For i As Integer = 0 To pairs.Length - 1 Step 2
                ' Names that T lacks are skipped silently. This lets one default list serve every
                ' request type, but a misspelt name in a test likewise has no effect.
                Dim p = GetType(T).GetProperty(CStr(pairs(i)))
                ' ChangeType converts each value to the property's type. For example, the Long id
                ' returned by Ticket becomes the Integer intTicketID, and True becomes a Boolean
                ' flag. An id beyond Integer range would throw an overflow here.
                If p IsNot Nothing Then p.SetValue(r, Convert.ChangeType(pairs(i + 1), p.PropertyType))
            Next
        Next
        Return r
    End Function

    Friend Shared Function Merge(ByVal key As String, ByVal ids As String, Optional ByVal letters As String = Nothing) As mailMergeResponseInfo
        ' Runs a merge by key over a comma-separated list of object ids. For letter merges the
        ' object list is empty and the letter ids go in letters. The first test checks the stored
        ' document, the tec file name "tec.dat" and key.docx. Being Friend, the helper is
        ' reachable from other classes in the test assembly.
        Return Soap.Call(GetType(MailMergeService), "performMailMergeUpdates", New mailMergeRequestInfo With {.nvMailMerge = key, .nvObjectID = ids,
            .nvCorrespondenceID = letters, .intAttendantId = 1, .dtEventDateTime = Now, .intStoredMIMEType = 1, .intOutputMIMEType = 2,
            .nvOriginalFileName = key & ".docx", .VBStoredData = Document, .intOrganisationID = 1, .nvTecFileName = "tec.dat"})
    End Function

    Private Shared Function MergeEx(ByVal key As String, ByVal ids As String, ByVal mergeStage As Integer, ByVal nextStage As Integer, Optional ByVal letters As String = Nothing) As mailMergeExResponseInfo
        ' The same call through MailMergeServiceEx, which also takes mergeStage (the stage the
        ' objects must be at) and nextStage (the stage to move them to). It sends the event status
        ' "key sent" and the type and description ids 7 and 8, which one test reads back from
        ' tbl_Event.
        Return Soap.Call(GetType(MailMergeServiceEx), "performMailMergeUpdates", New mailMergeExRequestInfo With {.nvMailMerge = key, .nvObjectID = ids,
            .nvCorrespondenceID = letters, .intAttendantId = 1, .dtEventDateTime = Now, .nvOriginalFileName = key & ".pdf", .VBStoredData = Document,
            .intMergeStageID = mergeStage, .intNextStageID = nextStage, .nvStatus = key & " sent", .nvDesc = "Printed by the merge", .intEventTypeID = 7,
            .intEventDescID = 8, .nvOutputFileType = "pdf", .intOrganisationID = 1, .nvLocaleID = "en-GB", .dt_CaseHearingDateValue = Now, .dtWarrantConfirmed = Now})
    End Function

    ''' <summary>Calls a letter-out web method on a new ticket issued (stage 100); checks the queued letter and returns the ticket.</summary>
    Private Shared Function LetterOutOnTicket(Of T As New)(ByVal service As Type, ByVal method As String, ByVal type As String) As Long
        ' A fresh issued ticket per call keeps the queries below from matching letters created
        ' elsewhere.
        Dim id = Ticket(100)
        ' The success message is the id of the event the letter-out created; it is used to find
        ' both the letter and the note.
        Dim eventId = Ok(Soap.Call(service, method, Req(Of T)("intTicketID", id, "intStageID", 100)))
        ' The letter must be queued and linked to both the event and the ticket, and it must carry
        ' Req's default correspondence name. The type argument is the letter type each web method
        ' stores.
        Assert.Equal(type, Db.Scalar("SELECT nv_LetterType FROM tbl_Letter WHERE int_EventID = @p0 AND int_ObjectID = @p1 AND nv_Status = 'Queued' AND nv_CorrespondenceName = 'A Driver'", eventId, id))
        ' The note text comes from Req's default ntxtEventNotes, which shows that each letter-out
        ' also writes a note on its event.
        Assert.Equal("Letter sent", Db.Scalar("SELECT nt_Notes FROM tbl_Notes WHERE int_EventID = @p0", eventId))
        Return id
    End Function

    ''' <summary>
    ''' Takes two tickets through three merges each, one per regime. It then checks what the last
    ''' debt merge stored, a merge that sets a stage outside that chain, and a permit merge.
    ''' </summary>
    <Fact>
    Public Sub MailMergeServiceTakesTicketsThroughTheirLifeCycle()
        ' Issued PCNs get their notice to owner, charge certificate and debt registration, under both regimes.
        Dim t = Ticket(100), tma = Ticket(100)
        ' Each tuple holds the merge key, the ticket, and the stage expected afterwards. The order
        ' matters, because each merge takes the ticket from the stage the previous merge left it
        ' at: t goes 100 to 101 to 103 to 104, and tma goes 100 to 400 to 404 to 405.
        For Each [step] In {Tuple.Create("NTO", t, 101), Tuple.Create("ChargeCert", t, 103), Tuple.Create("DREGTecOut", t, 104),
                Tuple.Create("NTOTMA2004", tma, 400), Tuple.Create("ChargeCertTMA2004", tma, 404), Tuple.Create("DREGTMA2004", tma, 405)}
            ' One id per call, so the merged count in the message must be "1".
            Assert.Equal("1", Ok(Merge([step].Item1, CStr([step].Item2))))
            Assert.Equal([step].Item3, StageOf("Ticket", [step].Item2))
        Next
        ' Sorting by event id descending, the newest event on t is the one DREGTecOut wrote.
        Assert.Equal("Debt registration printed", Db.Scalar("SELECT nv_Status FROM tbl_Event WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0 ORDER BY int_EventID DESC LIMIT 1", t))
        ' The join reaches the run through its item row for t, and the LIKE picks the debt run by
        ' its procedure name. The run keeps the tec file name sent by Merge and the decoded
        ' document.
        Assert.Equal("tec.dat", Db.Scalar("SELECT r.nv_TecFileName FROM tbl_MailMergeRun r JOIN tbl_MailMergeItem i ON i.int_MailMergeRunID = r.int_MailMergeRunID " &
            "WHERE i.nv_ObjectType = 'Ticket' AND i.int_ObjectID = @p0 AND r.vb_StoredData = 'letter' AND r.nv_ProcName LIKE '%Debt%'", t))
        ' A letter with no stage of its own leaves the ticket at its printed stage, from which it goes on as before.
        Dim cctv = Ticket(100)
        ' CCTVPCN moves a ticket from 100 to 522, as the next assertion expects.
        Ok(Merge("CCTVPCN", CStr(cctv)))
        Assert.Equal(522, StageOf("Ticket", cctv))
        ' From 522, NTO still applies and moves the ticket to 101, the same as from 100.
        Ok(Merge("NTO", CStr(cctv)))
        Assert.Equal(101, StageOf("Ticket", cctv))
        Dim p = Permit(701)
        ' Permit merges use the same helper with a permit id; the merge key decides which object
        ' type the ids refer to.
        Assert.Equal("1", Ok(Merge("PermitIssue", CStr(p))))
        Assert.Equal(591, StageOf("Permit", p))
    End Sub

    <Fact>
    Public Sub EveryMailMergeTakesTicketsFromTheStageTheyWaitAt()
        ' Reads every ticket merge key that has a target stage. GROUP_CONCAT joins them with
        ' commas, hence the Split.
        Dim keys = CStr(Db.Scalar("SELECT GROUP_CONCAT(nv_MailMerge) FROM tbl_MailMergeType WHERE nv_ObjectType = 'Ticket' AND int_ToStageID IS NOT NULL")).Split(","c)
        ' Pins the number of seeded ticket merge types with a target stage at 57. Adding or
        ' removing one in the seed data means changing this number.
        Assert.Equal(57, keys.Length)
        For Each key In keys
            ' The stage this merge moves tickets to.
            Dim target = CInt(Db.Scalar("SELECT int_ToStageID FROM tbl_MailMergeType WHERE nv_MailMerge = @p0", key))
            ' Picks the lowest stage below 500, other than 107, from which tbl_NextStage allows a
            ' move to the target; new tickets are created at that stage. If no such stage exists,
            ' MIN gives NULL and CInt throws.
            Dim waiting = CInt(Db.Scalar("SELECT MIN(int_StageID) FROM tbl_NextStage WHERE int_NextStageID = @p0 AND int_StageID < 500 AND int_StageID <> 107", target))
            Dim a = Ticket(waiting), b = Ticket(waiting)
            ' The WHERE makes this do nothing unless the waiting stage is 108. In that case, both
            ' tickets are marked cancelled before the merge runs.
            Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_StageID = 108 AND int_TicketID IN (@p0, @p1)", a, b)
            ' Two ids in one list, so the count must be "2" and both tickets must reach the target
            ' stage.
            Assert.Equal("2", Ok(Merge(key, a & "," & b)))
            Assert.Equal(target, StageOf("Ticket", a))
            Assert.Equal(target, StageOf("Ticket", b))
        Next
    End Sub

    <Fact>
    Public Sub PcnCancelledLetterGoesToTheTicketsCancelled()
        ' Tickets come from TicketsTests.Issue and are then cancelled at stage 100 through the
        ' CancelTicket service, before either merge runs.
        Dim a = TicketsTests.Issue(), b = TicketsTests.Issue()
        For Each t In {a, b}
            Ok(Soap.Call(GetType(CancelTicket), "Cancel", New cancelTicketRequestInfo With {.intTicketID = CInt(t), .intAttendantID = 1,
                .dtEventDateTime = Now, .intStageID = 100, .nvLocaleID = "en-GB"}))
        Next
        ' The same cancellation letter goes through both services: the plain merge for a, and the
        ' Ex merge for b, from stage 108 to 557.
        Assert.Equal("1", Ok(Merge("PCNCancelledLetterOut", CStr(a))))
        Assert.Equal("1", Ok(MergeEx("PCNCancelledLetterOut", CStr(b), 108, 557)))
        For Each t In {a, b}
            ' Both paths must end at stage 557 with the ticket still cancelled. Adding 0 turns the
            ' bit into a number for CONCAT, giving "557|1".
            Assert.Equal("557|1", Db.Scalar("SELECT CONCAT(int_StageID, '|', bit_Cancelled + 0) FROM tbl_Ticket WHERE int_TicketID = @p0", t))
        Next
    End Sub

    <Fact>
    Public Sub MailMergeRefusesObjectsWhoseStageDoesNotAllowTheMerge()
        Dim a = Ticket(100), b = Ticket(103)
        ' a waits at 100, but b is already at 103, so the whole NTO merge is refused.
        Dim response = Merge("NTO", a & "," & b)
        Assert.Equal("001", response.ErrorCode)
        Assert.StartsWith("This operation is not permitted on these Tickets", response.ErrorMessage)
        ' a keeps its stage and gets no event, so the refusal covers the whole list: one object at
        ' the wrong stage blocks the others too.
        Assert.Equal(100, StageOf("Ticket", a))
        Assert.Equal(0L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_Event WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", a)))

        ' A permit at 703 is refused for PermitIssue; the message names Permits instead of
        ' Tickets.
        Dim p = Permit(703)
        response = Merge("PermitIssue", CStr(p))
        Assert.Equal("001", response.ErrorCode)
        Assert.StartsWith("This operation is not permitted on these Permits", response.ErrorMessage)

        ' MergeEx compares each object with the given mergeStage. The ticket is at 101, not 100,
        ' so the call is refused with a message key instead of text.
        Dim ex = MergeEx("NTO", CStr(Ticket(101)), 100, 101)
        Assert.Equal("001", ex.ErrorCode)
        Assert.Equal("WSTicketsMovedToAnotherState", ex.ErrorMessage)
    End Sub

    <Fact>
    Public Sub LetterOutQueuesALetterThatTheLetterMergePrints()
        Dim a = Ticket(100), b = Ticket(100)
        ' Only the first call sets intAssignedTo, and the query below checks that it reaches a's
        ' ticket.
        Dim first = Ok(Soap.Call(GetType(LetterOut), "addToMailMerge", Req(Of letterOutRequestInfo)("intTicketID", a, "intStageID", 100, "nvOperation", "Letter", "intAssignedTo", 1)))
        Ok(Soap.Call(GetType(LetterOut), "addToMailMerge", Req(Of letterOutRequestInfo)("intTicketID", b, "intStageID", 100, "nvOperation", "Letter")))
        Assert.Equal(1, CInt(Db.Scalar("SELECT int_AssignedTo FROM tbl_Ticket WHERE int_TicketID = @p0", a)))
        ' a's letter is found through the event id returned by the call, and b's through its
        ' object; both lead to rows in tbl_Letter.
        Dim letterA = CLng(Db.Scalar("SELECT int_LetterID FROM tbl_Letter WHERE int_EventID = @p0", first))
        Dim letterB = CLng(Db.Scalar("SELECT int_LetterID FROM tbl_Letter WHERE int_ObjectID = @p0 AND nv_ObjectType = 'Ticket'", b))
        ' The queued letter keeps the decoded document, so its stored data reads as 'letter'.
        Assert.Equal("letter", Db.Scalar("SELECT CAST(vb_StoredData AS CHAR) FROM tbl_Letter WHERE int_LetterID = @p0", letterA))

        ' Letter merges pass an empty object list and put the letter ids in the third argument;
        ' both letters print in one run.
        Assert.Equal("2", Ok(Merge("Letter", "", letterA & "," & letterB)))
        ' Each printed letter is linked to the run that printed it.
        Assert.Equal(2L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_Letter WHERE int_LetterID IN (@p0, @p1) AND nv_Status = 'Printed' AND int_MailMergeRunID IS NOT NULL", letterA, letterB)))
        ' The merge also writes a "Letter printed" event on the letter's ticket.
        Assert.Equal("Letter printed", Db.Scalar("SELECT nv_Status FROM tbl_Event WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0 ORDER BY int_EventID DESC LIMIT 1", b))
        ' Merging a letter that is already printed is not an error, but nothing is printed, so the
        ' count is "0".
        Assert.Equal("0", Ok(Merge("Letter", "", CStr(letterA))))
    End Sub

    <Fact>
    Public Sub MailMergeServiceExMovesTicketsAndPermitsAndPrintsLetters()
        Dim a = Ticket(100), b = Ticket(100)
        Assert.Equal("2", Ok(MergeEx("NTO", a & "," & b, 100, 101)))
        Assert.Equal(101, StageOf("Ticket", b))
        ' The event holds the status MergeEx builds from the key ("NTO sent") and the type and
        ' description ids 7 and 8 it sends.
        Assert.Equal("NTO sent|7|8", Db.Scalar("SELECT CONCAT_WS('|', nv_Status, int_EventTypeID, int_EventDescID) FROM tbl_Event WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", a))

        ' Two permits at 701 take different merges, and each ends at the nextStage its call
        ' passes.
        Dim p = Permit(701), q = Permit(701)
        Ok(MergeEx("PermitIssue", CStr(p), 701, 591))
        Ok(MergeEx("PermitRenewalReminder", CStr(q), 701, 105))
        Assert.Equal(591, StageOf("Permit", p))
        Assert.Equal(105, StageOf("Permit", q))

        Dim r = Permit(701)
        ' Queues a permit letter through the permit letter-out service, using Req's defaults for
        ' everything else.
        Ok(Soap.Call(GetType(PermitLetterOut), "addToMailMerge", Req(Of PermitletterOutRequestInfo)("intPermitID", r, "intStageID", 701)))
        Dim letter = CLng(Db.Scalar("SELECT int_LetterID FROM tbl_Letter WHERE nv_ObjectType = 'Permit' AND int_ObjectID = @p0", r))
        ' Under the Ex service, a letter merge passes stages 0 and 0, an empty object list, and
        ' the letter id.
        Assert.Equal("1", Ok(MergeEx("PermitLetter", "", 0, 0, CStr(letter))))
        Assert.Equal("Printed", Db.Scalar("SELECT nv_Status FROM tbl_Letter WHERE int_LetterID = @p0", letter))
    End Sub

    <Fact>
    Public Sub LetterInKeepsTheDocumentReceived()
        Dim id = Ticket(100)
        ' The response message is the event id. The Base64 document is stored decoded, and the
        ' file path becomes nv_OriginalFileName.
        Dim eventId = Ok(Soap.Call(GetType(WS.LetterIn), "addToDocuments", New WS.letterInRequestInfo With {.intTicketID = CInt(id), .intAttendantId = 1,
            .dtEventDateTime = Now, .intStageID = 100, .ntxtNotes = "Reply from the driver", .nvOriginalFilePath = "reply.pdf", .nvDocument = Document}))
        ' Incoming letters are stored with nv_Direction 'In' and status 'Received'.
        Assert.Equal("reply.pdf|letter|Received", Db.Scalar("SELECT CONCAT_WS('|', nv_OriginalFileName, CAST(vb_StoredData AS CHAR), nv_Status) FROM tbl_Letter WHERE int_EventID = @p0 AND nv_Direction = 'In'", eventId))
        Assert.Equal("Reply from the driver", Db.Scalar("SELECT nt_Notes FROM tbl_Notes WHERE int_EventID = @p0", eventId))

        ' The letter may put the ticket on hold; the hold's own refusal (a finish stage: 002) comes back after the letter is kept.
        Dim held = Ticket(100)
        ' bitLetterHold with DaysHold 14 puts the ticket on hold; the next query checks the flag.
        Ok(Soap.Call(GetType(WS.LetterIn), "addToDocuments", Req(Of WS.letterInRequestInfo)("intTicketID", held, "intStageID", 100, "bitLetterHold", True, "DaysHold", 14)))
        Assert.Equal(1, CInt(Db.Scalar("SELECT bit_OnHold FROM tbl_Ticket WHERE int_TicketID = @p0", held)))
        ' The lowest ticket stage flagged as a finish stage. A ticket created there cannot be put
        ' on hold.
        Dim finish = CInt(Db.Scalar("SELECT MIN(int_StageID) FROM tbl_Stage WHERE nv_ObjectType = 'Ticket' AND bit_FinishState = 1"))
        Dim closed = Ticket(finish)
        Dim refused = Soap.Call(GetType(WS.LetterIn), "addToDocuments", Req(Of WS.letterInRequestInfo)("intTicketID", closed, "intStageID", finish, "bitLetterHold", True))
        ' "002" is the refusal of the hold, not of the letter; the ticket's hold flag stays 0.
        Assert.Equal("002", refused.ErrorCode)
        Assert.StartsWith("This action is not now permitted on this PVT", refused.ErrorMessage)
        Assert.Equal(0, CInt(Db.Scalar("SELECT bit_OnHold FROM tbl_Ticket WHERE int_TicketID = @p0", closed)))
    End Sub

    <Fact>
    Public Sub PermitLettersGoOutAndComeIn()
        Dim id = Permit(701)
        ' The property name must match the request type exactly, because Req skips names it cannot
        ' find. The text lands in nt_MergeText.
        Dim outEvent = Ok(Soap.Call(GetType(PermitLetterOut), "addToMailMerge", Req(Of PermitletterOutRequestInfo)("intPermitID", id, "intStageID", 701,
            "nvOperation", "PermitReminder", "ntxtPermitCorrespodenceTextForMerge", "Your permit")))
        Assert.Equal("PermitReminder|Your permit|Queued", Db.Scalar("SELECT CONCAT_WS('|', nv_LetterType, nt_MergeText, nv_Status) FROM tbl_Letter WHERE int_EventID = @p0", outEvent))
        Dim inEvent = Ok(Soap.Call(GetType(PermitLetterIn), "addToDocuments", New PermitLetterInRequestInfo With {.intPermitID = CInt(id), .intAttendantId = 1,
            .dtEventDateTime = Now, .intStageID = 701, .ntxtNotes = "Permit holder wrote", .nvOriginalFilePath = "holder.pdf", .nvDocument = Document}))
        ' Letters coming in on a permit carry the object type 'Permit'.
        Assert.Equal("Permit|holder.pdf", Db.Scalar("SELECT CONCAT_WS('|', nv_ObjectType, nv_OriginalFileName) FROM tbl_Letter WHERE int_EventID = @p0 AND nv_Direction = 'In'", inEvent))
    End Sub

    <Fact>
    Public Sub NoticeOfAcceptanceLetterOutQueuesTheLetter()
        ' Each call passes the service type, the web method name, and the letter type the method
        ' stores. Method names are matched as written, including case, such as
        ' "NoticeOfrejectionLetterOut" below.
        LetterOutOnTicket(Of NoticeOfAcceptanceLetterOutRequestInfo)(GetType(NoticeOfAcceptanceLetterOut), "NoticeOfAcceptanceLetterOut", "NoticeOfAcceptance")
    End Sub

    <Fact>
    Public Sub NoticeOfAcceptanceLetterOutTMA2004QueuesTheLetter()
        LetterOutOnTicket(Of NoticeOfAcceptanceLetterOutTMA2004RequestInfo)(GetType(NoticeOfAcceptanceLetterOutTMA2004), "NoticeOfAcceptanceLetterOutTMA2004", "NoticeOfAcceptanceTMA2004")
    End Sub

    <Fact>
    Public Sub NoticeOfAcceptanceLetterOutInformalQueuesTheLetter()
        ' The service class name differs from the method name here; the generic argument chooses
        ' the request type that Req builds.
        LetterOutOnTicket(Of NoticeOfAcceptanceLetterOutInformalRequestInfo)(GetType(NOALetterOutInformalRepresentationTMA2004), "NoticeOfAcceptanceLetterOutInformal", "NoticeOfAcceptanceInformalRepresentation")
    End Sub

    <Fact>
    Public Sub NoticeOfRejectionLetterOutQueuesTheLetter()
        LetterOutOnTicket(Of NoticeOfRejectionletterOutRequestInfo)(GetType(NoticeOfRejectionLetterOut), "NoticeOfrejectionLetterOut", "NoticeOfRejection")
    End Sub

    <Fact>
    Public Sub NoticeOfRejectionLetterOutTMA2004QueuesTheLetter()
        LetterOutOnTicket(Of NoticeOfRejectionletterOutTMA2004RequestInfo)(GetType(NoticeOfRejectionLetterOutTMA2004), "NoticeOfrejectionLetterOutTMA2004", "NoticeOfRejectionTMA2004")
    End Sub

    <Fact>
    Public Sub NoticeOfRejectionLetterOutInformalQueuesTheLetter()
        LetterOutOnTicket(Of NoticeOfRejectionLetterOutInformalRepresentationRequestInfo)(GetType(NoticeOfRejectionLetterOutInformalRepTMA2004), "NoticeOfrejectionLetterOutInformalRepresentation", "NoticeOfRejectionInformalRepresentation")
    End Sub

    <Fact>
    Public Sub CancelLetterOutTMA2004QueuesTheLetter()
        LetterOutOnTicket(Of CancelLetterOutTMA2004RequestInfo)(GetType(CancelLetterOutTMA2004), "CancelLetterOutTMA2004", "PCNCancelledTMA2004")
    End Sub

    <Fact>
    Public Sub StatementOfTruthLetterOutMovesTheTicketOn()
        Dim id = Ticket(100)
        ' The caller supplies the next stage, status, description and event type id in the
        ' request.
        Dim eventId = Ok(Soap.Call(GetType(StatementOfTruthLetterOut), "StatementOfTruthLetterOut", Req(Of StatementOfTruthLetterOutRequestInfo)("intTicketID", id,
            "intStageID", 100, "intNextStageID", 101, "nvStatus", "SoT sent", "nvDesc", "Statement of truth", "intEventTypeID", 3)))
        Assert.Equal(101, StageOf("Ticket", id))
        ' The event records the move from 100 to 101 and is joined to a letter of type
        ' StatementOfTruth.
        Assert.Equal("SoT sent|100|101|StatementOfTruth", Db.Scalar("SELECT CONCAT_WS('|', e.nv_Status, e.int_FromStageID, e.int_ToStageID, l.nv_LetterType) " &
            "FROM tbl_Event e JOIN tbl_Letter l ON l.int_EventID = e.int_EventID WHERE e.int_EventID = @p0", eventId))
    End Sub

    <Fact>
    Public Sub WordLetterOutSavesTheStageAndTheAdjustedCharge()
        Dim id = Ticket(100)
        ' bitSaveStage makes the move to intNextStage stick, and bitAdjustedCharges sets
        ' bit_AdjustedCharge on the ticket. The country is stored on the letter.
        Dim eventId = Ok(Soap.Call(GetType(WordLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", id, "intStageID", 100,
            "intNextStage", 101, "bitSaveStage", True, "bitAdjustedCharges", True, "nvStatusType", "Word letter", "nvCorrespondenceCountry", "UK")))
        Assert.Equal(101, StageOf("Ticket", id))
        Assert.Equal(1, CInt(Db.Scalar("SELECT bit_AdjustedCharge FROM tbl_Ticket WHERE int_TicketID = @p0", id)))
        Assert.Equal("WordLetter|UK", Db.Scalar("SELECT CONCAT_WS('|', nv_LetterType, nv_CorrespondenceCountry) FROM tbl_Letter WHERE int_EventID = @p0", eventId))
    End Sub

    <Fact>
    Public Sub WordPermitLetterOutSavesThePermitsStage()
        Dim id = Permit(701)
        ' The permit id goes in intTicketID, because WordPermitLetterOut takes the same request
        ' type as WordLetterOut.
        Dim eventId = Ok(Soap.Call(GetType(WordPermitLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", id, "intStageID", 701,
            "intNextStage", 702, "bitSaveStage", True)))
        Assert.Equal(702, StageOf("Permit", id))
        ' The letter is filed against the permit, not a ticket.
        Assert.Equal("Permit", Db.Scalar("SELECT nv_ObjectType FROM tbl_Letter WHERE int_EventID = @p0", eventId))
    End Sub

    <Fact>
    Public Sub WordLettersApplyTheChargeOnceAndCheckTheStages()
        Dim id = Ticket(100)
        ' The PCN number is read back to build the exact refusal message expected below.
        Dim pcn = CStr(Db.Scalar("SELECT nv_PCNNumber FROM tbl_Ticket WHERE int_TicketID = @p0", id))
        Ok(Soap.Call(GetType(WordLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", id, "intStageID", 100, "bitAdjustedCharges", True)))
        ' A second adjusted charge on the same ticket is refused with "002", so the charge applies
        ' once only.
        Dim again As WordLetterOutResponseInfo = Soap.Call(GetType(WordLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", id, "intStageID", 100, "bitAdjustedCharges", True))
        Assert.Equal("002", again.ErrorCode)
        Assert.Equal("A Code 12 Charge cannot be applied to " & pcn & ".", again.ErrorMessage)

        ' A move from 100 to 104 is not allowed, and the call is answered with code "100".
        Dim notAllowed As WordLetterOutResponseInfo = Soap.Call(GetType(WordLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", id, "intStageID", 100, "intNextStage", 104, "bitSaveStage", True))
        Assert.Equal("100", notAllowed.ErrorCode)
        ' A new permit has no previous stage to return to, so the call is refused with "003".
        Dim noPrevious As WordLetterOutResponseInfo = Soap.Call(GetType(WordPermitLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", Permit(701), "intStageID", 701, "nvOperation", "ReturnToPreviousStage"))
        Assert.Equal("003", noPrevious.ErrorCode)
        Assert.StartsWith("This PVT can not be send back to the previous stage", noPrevious.ErrorMessage)

        ' After a saved move from 100 to 101, ReturnToPreviousStage at 101 brings the ticket back
        ' to 100.
        Ok(Soap.Call(GetType(WordLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", id, "intStageID", 100, "intNextStage", 101, "bitSaveStage", True)))
        Ok(Soap.Call(GetType(WordLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", id, "intStageID", 101, "nvOperation", "ReturnToPreviousStage")))
        Assert.Equal(100, StageOf("Ticket", id))
    End Sub

    <Fact>
    Public Sub LettersRefuseAnObjectMovedByAnotherUser()
        ' The objects are created at 101 and 702 while every request claims 100 or 701, so each
        ' service finds its object moved.
        Dim t = Ticket(101), p = Permit(702)
        Dim calls As New List(Of Object) From {
            Soap.Call(GetType(LetterOut), "addToMailMerge", Req(Of letterOutRequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(WS.LetterIn), "addToDocuments", Req(Of WS.letterInRequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(PermitLetterOut), "addToMailMerge", Req(Of PermitletterOutRequestInfo)("intPermitID", p, "intStageID", 701)),
            Soap.Call(GetType(PermitLetterIn), "addToDocuments", Req(Of PermitLetterInRequestInfo)("intPermitID", p, "intStageID", 701)),
            Soap.Call(GetType(NoticeOfAcceptanceLetterOut), "NoticeOfAcceptanceLetterOut", Req(Of NoticeOfAcceptanceLetterOutRequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(NoticeOfAcceptanceLetterOutTMA2004), "NoticeOfAcceptanceLetterOutTMA2004", Req(Of NoticeOfAcceptanceLetterOutTMA2004RequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(NOALetterOutInformalRepresentationTMA2004), "NoticeOfAcceptanceLetterOutInformal", Req(Of NoticeOfAcceptanceLetterOutInformalRequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(NoticeOfRejectionLetterOut), "NoticeOfrejectionLetterOut", Req(Of NoticeOfRejectionletterOutRequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(NoticeOfRejectionLetterOutTMA2004), "NoticeOfrejectionLetterOutTMA2004", Req(Of NoticeOfRejectionletterOutTMA2004RequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(NoticeOfRejectionLetterOutInformalRepTMA2004), "NoticeOfrejectionLetterOutInformalRepresentation", Req(Of NoticeOfRejectionLetterOutInformalRepresentationRequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(CancelLetterOutTMA2004), "CancelLetterOutTMA2004", Req(Of CancelLetterOutTMA2004RequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(StatementOfTruthLetterOut), "StatementOfTruthLetterOut", Req(Of StatementOfTruthLetterOutRequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(WordLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", t, "intStageID", 100)),
            Soap.Call(GetType(WordPermitLetterOut), "WordLetterOut", Req(Of WordLetterOutRequestInfo)("intTicketID", p, "intStageID", 701))}
        ' Responses are bound late; each of the fourteen must be "001" with a message mentioning
        ' another user.
        For Each response In calls
            Assert.Equal("001", response.ErrorCode)
            Assert.Contains("another user", response.ErrorMessage)
        Next
        ' None of the refused calls wrote a letter row for either object.
        Assert.Equal(0L, Convert.ToInt64(Db.Scalar("SELECT COUNT(*) FROM tbl_Letter WHERE (nv_ObjectType = 'Ticket' AND int_ObjectID = @p0) OR (nv_ObjectType = 'Permit' AND int_ObjectID = @p1)", t, p)))
    End Sub

    <Fact>
    Public Sub AutomatedPrintingKeepsItsConfigurationAndMarksPrintJobs()
        ' saveConfiguration stores the XML for organisation 1 and answers "Saved".
        Dim saved As AutomatedPrinterConfigurationResponseInfo = Soap.Call(GetType(AutomatedPrinterConfiguration), "AutomatedPrinterConfiguration",
            New AutomatedPrinterConfigurationRequestInfo With {.intOrganisationID = 1, .OperationName = "saveConfiguration", .nvLocaleID = "en-GB",
            .strUpdatedXML = "<Printing><Printer>HP1</Printer></Printing>"})
        Assert.Equal("Saved", Ok(saved))
        ' getConfiguration returns the stored XML unchanged in the message field.
        Assert.Equal("<Printing><Printer>HP1</Printer></Printing>", Ok(Soap.Call(GetType(AutomatedPrinterConfiguration), "AutomatedPrinterConfiguration",
            New AutomatedPrinterConfigurationRequestInfo With {.intOrganisationID = 1, .OperationName = "getConfiguration", .nvLocaleID = "en-GB"})))

        Dim t = Ticket(100)
        Ok(Merge("NTO", CStr(t)))
        ' The run id of the NTO merge, reached through the run's item row for t. It is kept as a
        ' string to compare with the monitor's comma-separated list.
        Dim run = CStr(Db.Scalar("SELECT int_MailMergeRunID FROM tbl_MailMergeItem WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = @p0", t))
        ' All monitor calls share the organisation, the printer HP1 and the locale; only the
        ' operation and the id list vary.
        Dim monitor = Function(op As String, ids As String) Soap.Call(GetType(PrintJobMonitor), "PrintJobMonitor", New PrintJobMonitorRequestInfo With {
            .intOrganisationID = 1, .OperationName = op, .nvPrintJobMonitorIDs = ids, .nvPrinterName = "HP1", .nvLocaleID = "en-GB"})
        ' getPrintJobs lists the run ids awaiting print, separated by commas, and the new run is
        ' among them.
        Assert.Contains(run, Ok(monitor("getPrintJobs", Nothing)).Split(","c))
        ' updatePrintJobs marks the given runs printed on the named printer and answers with their
        ' count.
        Assert.Equal("1", Ok(monitor("updatePrintJobs", run)))
        Assert.Equal("Printed|HP1", Db.Scalar("SELECT CONCAT_WS('|', nv_PrintStatus, nv_PrinterName) FROM tbl_MailMergeRun WHERE int_MailMergeRunID = @p0", run))
        ' Once printed, the run drops out of the pending list.
        Assert.DoesNotContain(run, Ok(monitor("getPrintJobs", Nothing)).Split(","c))

        ' An operation the monitor does not handle is answered with code "50000".
        Dim unknown = monitor("reprint", run)
        Assert.Equal("50000", unknown.ErrorCode)
        Assert.Equal("Unknown automated printing operation", unknown.ErrorMessage)
    End Sub

End Class
