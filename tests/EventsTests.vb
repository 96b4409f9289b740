Imports torriZa

''' <summary>Events, history, notes, attachments, witnesses, undo and the configurable actions.</summary>
Public Class EventsTests

    ' Stages seeded by db/20_events.sql: tickets 200 -> 201 -> 202 (finish), 200 -> 202; permits 210 -> 211 (finish).
    Private Shared Function NewTicket(ByVal stage As Integer, Optional ByVal amount As Decimal = 70D, Optional ByVal balance As Decimal = 70D) As Long
        ' Inserts a ticket for organisation 1 at the given stage and returns its new id. The
        ' number is "EV" plus the first 12 hex digits of a fresh GUID, so repeated runs do not
        ' reuse a number. The default amount and balance of 70 leave the ticket unpaid. Passing a
        ' balance of 0 is how the witness test makes a paid one.
        Return Db.Insert("INSERT INTO tbl_Ticket (nv_PCNNumber, int_OrganisationID, int_StageID, mon_Amount, mon_Balance) VALUES (@p0, 1, @p1, @p2, @p3)",
            "EV" & Guid.NewGuid().ToString("N").Substring(0, 12), stage, amount, balance)
    End Function

    ''' <summary>
    ''' Writes a photo attachment row ('Ticket' object type, 'P' attachment type) directly, without
    ''' going through a service. This gives the photo-reading, photo-removal and description tests
    ''' rows with known ids, names and bytes.
    ''' </summary>
    Private Shared Function AddPhotoRow(ByVal ticket As Long, ByVal name As String, ByVal bytes As Byte()) As Long
        Return Db.Insert("INSERT INTO tbl_ObjectAttachment (nv_ObjectType, int_ObjectID, nv_AttachmentType, nv_OriginalFileName, bin_Attachment) VALUES ('Ticket', @p0, 'P', @p1, @p2)", ticket, name, bytes)
    End Function

    ''' <summary>
    ''' Reads the ticket's stored stage. Scalar turns a missing row into Nothing, and CInt then
    ''' yields 0.
    ''' </summary>
    Private Shared Function Stage(ByVal ticket As Long) As Integer
        Return CInt(Db.Scalar("SELECT int_StageID FROM tbl_Ticket WHERE int_TicketID = @p0", ticket))
    End Function

    ''' <summary>
    ''' On success the services put the new event id, as text, in ErrorMessage. This overload parses
    ''' it with CLng and returns the note saved against that event, so a non-numeric message throws
    ''' rather than comparing unequal.
    ''' </summary>
    Private Shared Function Notes(ByVal eventId As String) As String
        Return CStr(Db.Scalar("SELECT nt_Notes FROM tbl_Notes WHERE int_EventID = @p0", CLng(eventId)))
    End Function

    ''' <summary>
    ''' Calls AddNotes with attendant 1 as both author and assignee. intStageID is the stage the
    ''' caller believes the object is at, which the service checks against the stored one.
    ''' sourceType 0 is used for tickets and 1 for the permit below.
    ''' </summary>
    Private Shared Function Notes(ByVal ticket As Long, ByVal stage As Integer, ByVal text As String, Optional ByVal sourceType As Integer = 0) As AddNotesResponseInfo
        Return Soap.Call(GetType(AddNotes), "AddNotes", New AddNotesRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1,
            .intAttendantAssigned = 1, .strNotes = text, .intStageID = stage, .intSourceType = sourceType, .strStatus = "Notes", .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub AddNotesRecordsNotesOnTicketsAndPermits()
        ' The success path returns "000" with the event id. It also reassigns the ticket to the
        ' sending attendant, which the int_AssignedTo check confirms.
        Dim ticket = NewTicket(200)
        Dim response = Notes(ticket, 200, "Driver rang")
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Driver rang", Notes(response.ErrorMessage))
        Assert.Equal(1, CInt(Db.Scalar("SELECT int_AssignedTo FROM tbl_Ticket WHERE int_TicketID = @p0", ticket)))

        ' The permit is inserted directly at stage 210. Sending source type 1 makes the service
        ' record the event with object type 'Permit' instead of 'Ticket'.
        Dim permit = Db.Insert("INSERT INTO tbl_Permit (nv_PermitNumber, int_StageID) VALUES ('EVP', 210)")
        response = Notes(permit, 210, "Permit note", 1)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Permit", Db.Scalar("SELECT nv_ObjectType FROM tbl_Event WHERE int_EventID = @p0", CLng(response.ErrorMessage)))
        Assert.Equal("Permit note", Notes(response.ErrorMessage))
    End Sub

    <Fact>
    Public Sub AddNotesNeedsTheStageSentAndNoFinishStage()
        ' The ticket is stored at 201 but the caller claims 200, giving "001". The second ticket
        ' sits at 202, the seeded finish stage, and the claimed stage matches it, so only the
        ' finish rule applies and gives "002".
        Dim moved = Notes(NewTicket(201), 200, "x")
        Assert.Equal("001", moved.ErrorCode)
        Assert.Equal("OperationCancelledByUser", moved.ErrorMessage)
        Dim closed = Notes(NewTicket(202), 202, "x")
        Assert.Equal("002", closed.ErrorCode)
        Assert.Equal("OperationNotpermitted", closed.ErrorMessage)
    End Sub

    Private Shared Function Witness(ByVal ticket As Long, ByVal stage As Integer) As AddWitnessResponseInfo
        ' Sends one witness with a statement required. The witness name and address are fixed, so
        ' tests identify the row by the returned witness id.
        Return Soap.Call(GetType(AddWitness), "AddWitness", New AddWitnessRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket),
            .intStageID = stage, .nvWitnessName = "Wendy Witness", .nvWitnessAddress = "1 High St", .bitStatementReq = True,
            .dtEventDateTime = Now, .strNotes = "Saw it"})
    End Function

    <Fact>
    Public Sub AddWitnessAddsTheWitness()
        Dim ticket = NewTicket(200)
        ' A hearing date must exist before a witness can be added. Db.Scalar is used for the
        ' UPDATE only to run it; its result is ignored.
        Db.Scalar("UPDATE tbl_Ticket SET dt_HearingDate = NOW() WHERE int_TicketID = @p0", ticket)
        Dim response = Witness(ticket, 200)
        Assert.Equal("000", response.ErrorCode)
        ' ErrorMessage carries the new witness id. Filtering on both the witness id and the ticket
        ' id proves the witness was attached to this ticket.
        Assert.Equal("Wendy Witness", Db.Scalar("SELECT nv_WitnessName FROM tbl_TicketWitness WHERE int_WitnessID = @p0 AND int_TicketID = @p1", CLng(response.ErrorMessage), ticket))
        ' The flag is compared as UInt64 through Convert, so the check does not depend on which
        ' integer type the BIT column comes back as.
        Assert.Equal(1UL, Convert.ToUInt64(Db.Scalar("SELECT bit_StatementReq FROM tbl_TicketWitness WHERE int_WitnessID = @p0", CLng(response.ErrorMessage))))
    End Sub

    <Fact>
    Public Sub RemoveWitnessRemovesTheNamedWitness()
        Dim ticket = NewTicket(200)
        ' Two witnesses are added and only "B" is removed. This shows the service acts on
        ' intWitnessID alone and not on every witness of the ticket.
        Dim kept = Db.Insert("INSERT INTO tbl_TicketWitness (int_TicketID, nv_WitnessName) VALUES (@p0, 'A')", ticket)
        Dim gone = Db.Insert("INSERT INTO tbl_TicketWitness (int_TicketID, nv_WitnessName) VALUES (@p0, 'B')", ticket)
        Dim response As RemoveWitnessResponseInfo = Soap.Call(GetType(RemoveWitness), "RemoveWitness", New RemoveWitnessRequestInfo With {
            .intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 200, .intWitnessID = CInt(gone), .dtEventDateTime = Now, .strNotes = "Withdrawn"})
        ' Removal is a soft delete. Both rows remain and only bit_Removed differs, while the notes
        ' are stored on the returned event.
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Withdrawn", Notes(response.ErrorMessage))
        Assert.Equal(1UL, Convert.ToUInt64(Db.Scalar("SELECT bit_Removed FROM tbl_TicketWitness WHERE int_WitnessID = @p0", gone)))
        Assert.Equal(0UL, Convert.ToUInt64(Db.Scalar("SELECT bit_Removed FROM tbl_TicketWitness WHERE int_WitnessID = @p0", kept)))
    End Sub

    <Fact>
    Public Sub WitnessesNeedTheStageSentAnUnpaidTicketAndAHearingDate()
        ' Each ticket breaks one rule, which reveals the order of checks. The moved ticket is also
        ' unpaid and has no hearing date, yet gets the stage error "002", so the stage check runs
        ' first. The paid ticket has no hearing date but gets "001", so the paid check comes
        ' before the hearing check, which gives "003".
        Dim moved = Witness(NewTicket(201), 200)
        Assert.Equal("002", moved.ErrorCode)
        Assert.StartsWith("This action is not now permitted on this PVT as another user has moved it", moved.ErrorMessage)
        Dim paid = Witness(NewTicket(200, 70D, 0D), 200)
        Assert.Equal("001", paid.ErrorCode)
        Assert.Contains("marked as 'paid'", paid.ErrorMessage)
        Dim noHearing = Witness(NewTicket(200), 200)
        Assert.Equal("003", noHearing.ErrorCode)
        Assert.Equal("This action is not permitted on this PVT as no hearing date has been set.", noHearing.ErrorMessage)
    End Sub

    Private Shared Function Document(ByVal ticket As Long, ByVal stage As Integer, ByVal file As String, Optional ByVal nextStage As Integer = 0) As addDocumentResponseInfo
        ' The SOAP method name on AddDocument is "dq", as called here. The file travels as base64
        ' of bytes 1, 2, 3, and intNextStageID is the stage to move to.
        Return Soap.Call(GetType(AddDocument), "dq", New addDocumentRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1,
            .ntxtTextDesc = "Owner letter", .nvOriginalFileName = file, .binAttachment = Convert.ToBase64String({1, 2, 3}), .intStageID = stage,
            .intSourceType = 0, .strStatus = "Document added", .nvLocaleID = "en-GB", .intNextStageID = nextStage})
    End Function

    <Fact>
    Public Sub AddDocumentStoresTheFileAndMovesTheTicket()
        Dim ticket = NewTicket(200)
        ' The document is stored with attachment type 'D' against the ticket. The base64 payload
        ' is decoded back to the same three bytes, and the ticket moves from 200 to 201 in the
        ' same call.
        Dim response = Document(ticket, 200, "letter.pdf", 201)
        Assert.Equal("000", response.ErrorCode)
        Dim id = CLng(response.ErrorMessage)
        Assert.Equal("letter.pdf", Db.Scalar("SELECT nv_OriginalFileName FROM tbl_ObjectAttachment WHERE int_AttachmentID = @p0 AND int_ObjectID = @p1 AND nv_AttachmentType = 'D'", id, ticket))
        Assert.Equal(New Byte() {1, 2, 3}, CType(Db.Scalar("SELECT bin_Attachment FROM tbl_ObjectAttachment WHERE int_AttachmentID = @p0", id), Byte()))
        Assert.Equal(201, Stage(ticket))
    End Sub

    <Fact>
    Public Sub AddDocumentChecksFileTypeAndTicket()
        ' The .exe name is rejected with "001" even though the ticket is otherwise valid. A
        ' cancelled ticket reports OperationCancelledByUser (its code is not checked), and a stage
        ' mismatch gives "003".
        Dim wrongType = Document(NewTicket(200), 200, "virus.exe")
        Assert.Equal("001", wrongType.ErrorCode)
        Assert.Equal("WSInvalidFileTypeDoc", wrongType.ErrorMessage)
        Dim cancelled = NewTicket(200)
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", cancelled)
        Assert.Equal("OperationCancelledByUser", Document(cancelled, 200, "a.txt").ErrorMessage)
        Dim moved = Document(NewTicket(201), 200, "a.txt")
        Assert.Equal("003", moved.ErrorCode)
        Assert.Equal("WSActionMovedToAnotherState", moved.ErrorMessage)
    End Sub

    <Fact>
    Public Sub AddPhotoStoresThePhotograph()
        Dim ticket = NewTicket(200)
        ' The original file name has an upper-case .JPG extension and is still accepted. The
        ' stored row has attachment type 'P'.
        Dim response As addPhotoResponseInfo = Soap.Call(GetType(AddPhoto), "AddPhoto", New addPhotoRequestInfo With {.intTicketID = CInt(ticket),
            .intAttendantID = 1, .intStageID = 200, .dtEventDateTime = Now, .binAttachment = Convert.ToBase64String({9, 8}), .ntxtTextDesc = "Front",
            .nvOriginalFileName = "front.JPG", .nvLocaleID = "en-GB"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("P", Db.Scalar("SELECT nv_AttachmentType FROM tbl_ObjectAttachment WHERE int_AttachmentID = @p0 AND int_ObjectID = @p1", CLng(response.ErrorMessage), ticket))
    End Sub

    <Fact>
    Public Sub AddAudioStoresTheRecording()
        Dim ticket = NewTicket(200)
        ' Audio is stored as attachment type 'A', and the returned id selects the row.
        Dim response As addAudioResponseInfo = Soap.Call(GetType(AddAudio), "AddAudio", New addAudioRequestInfo With {.intTicketID = CInt(ticket),
            .intAttendantID = 1, .intStageID = 200, .dtEventDateTime = Now, .binAttachment = Convert.ToBase64String({7}), .ntxtTextDesc = "Call",
            .nvOriginalFileName = "call.mp3", .nvLocaleID = "en-GB"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("call.mp3", Db.Scalar("SELECT nv_OriginalFileName FROM tbl_ObjectAttachment WHERE int_AttachmentID = @p0 AND nv_AttachmentType = 'A'", CLng(response.ErrorMessage)))
    End Sub

    Private Shared Function Video(ByVal ticket As Long, ByVal stage As Integer, ByVal file As String) As addVideoResponseInfo
        ' Sends a two-byte clip under the given file name, so the same helper covers both valid
        ' and invalid extensions.
        Return Soap.Call(GetType(AddVideo), "AddVideo", New addVideoRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1,
            .intStageID = stage, .dtEventDateTime = Now, .binAttachment = Convert.ToBase64String({5, 5}), .ntxtTextDesc = "Clip",
            .nvOriginalFileName = file, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub AddVideoStoresTheClip()
        Dim ticket = NewTicket(200)
        ' Video rows have type 'V'. The description sent as ntxtTextDesc lands in nt_TextDesc.
        Dim response = Video(ticket, 200, "clip.mp4")
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Clip", Db.Scalar("SELECT nt_TextDesc FROM tbl_ObjectAttachment WHERE int_AttachmentID = @p0 AND nv_AttachmentType = 'V'", CLng(response.ErrorMessage)))
    End Sub

    <Fact>
    Public Sub MediaChecksFileTypeCancellationAndStage()
        ' A .jpg name is rejected as a video with "001". A cancelled ticket gives "002"
        ' PCNCancelled, and a stage mismatch gives "003". This is the same order as AddDocument,
        ' but with different message keys.
        Dim wrongType = Video(NewTicket(200), 200, "clip.jpg")
        Assert.Equal("001", wrongType.ErrorCode)
        Assert.Equal("InvalidVideoFile", wrongType.ErrorMessage)
        Dim cancelled = NewTicket(200)
        Db.Scalar("UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = @p0", cancelled)
        Dim response = Video(cancelled, 200, "clip.mp4")
        Assert.Equal("002", response.ErrorCode)
        Assert.Equal("PCNCancelled", response.ErrorMessage)
        response = Video(NewTicket(201), 200, "clip.mp4")
        Assert.Equal("003", response.ErrorCode)
        Assert.Equal("ActionNotPermitted", response.ErrorMessage)
    End Sub

    <Fact>
    Public Sub GetPhotographReturnsTheTicketsPhotos()
        Dim ticket = NewTicket(200)
        ' GetPhotograph takes the printed ticket number, not the id, so the test reads back the
        ' generated number first.
        Dim number = CStr(Db.Scalar("SELECT nv_PCNNumber FROM tbl_Ticket WHERE int_TicketID = @p0", ticket))
        AddPhotoRow(ticket, "front.jpg", {1, 2, 3})
        AddPhotoRow(ticket, "rear.jpg", {4, 5})
        Dim response As GetPhotographResponse = Soap.Call(GetType(CPMSPvt3), "GetPhotograph", New GetPhotographRequest With {.ticketnumber = number})
        Assert.Equal("000", response.ResponseCode)
        Assert.Equal(number, response.ticketnumber)
        ' Photos come back in insertion order with their file names. Image holds the stored bytes
        ' as base64, so the first entry matches the bytes 1, 2, 3 written above.
        Assert.Equal({"front.jpg", "rear.jpg"}, response.Photos.Select(Function(p) p.ImageName).ToArray())
        Assert.Equal(Convert.ToBase64String({1, 2, 3}), response.Photos(0).Image)

        ' An unknown number gives response code "100". Photos is still an empty list rather than
        ' Nothing, since Assert.Empty accepts it.
        Dim unknown As GetPhotographResponse = Soap.Call(GetType(CPMSPvt3), "GetPhotograph", New GetPhotographRequest With {.ticketnumber = "NO-SUCH"})
        Assert.Equal("100", unknown.ResponseCode)
        Assert.Empty(unknown.Photos)
    End Sub

    <Fact>
    Public Sub GenerateEventRecordsTheEvent()
        Dim ticket = NewTicket(200)
        Dim request As New GenerateEventRequestInfo With {.intAttendantID = 1, .intObjectID = CInt(ticket), .intOrganisation = 1,
            .nvFormName = "TicketView", .nvOperation = "Viewed", .nvDescCol = "Ticket viewed", .monAmount = 70D, .monBalance = 70D, .strNotes = "Looked"}
        ' The SOAP method name on GenerateEvent is "er". The event row keeps nvFormName, and
        ' nvOperation is stored as nv_Status, which is how the row is found.
        Dim response As GenerateEventResponseInfo = Soap.Call(GetType(GenerateEvent), "er", request)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("TicketView", Db.Scalar("SELECT nv_FormName FROM tbl_Event WHERE int_ObjectID = @p0 AND nv_Status = 'Viewed'", ticket))

        ' The same request object is reused with an object id that has no ticket. The service then
        ' reports "50000" in ErrorCode and "001" in ErrorMessage.
        request.intObjectID = Integer.MaxValue
        response = Soap.Call(GetType(GenerateEvent), "er", request)
        Assert.Equal("50000", response.ErrorCode)
        Assert.Equal("001", response.ErrorMessage)
    End Sub

    ''' <summary>
    ''' The trailing underscore is there because Call is a Visual Basic keyword. The request records
    ''' a visit with the agitated flag set.
    ''' </summary>
    Private Shared Function Call_(ByVal ticket As Long, ByVal stage As Integer) As RecordPhoneCallVisitResponseInfo
        Return Soap.Call(GetType(RecordPhoneCallVisit), "RecordPhoneCallVisit", New RecordPhoneCallVisitRequestInfo With {.intTicketID = CInt(ticket),
            .intAttendantID = 1, .intStageID = stage, .dtEventDateTime = Now, .strNotes = "Wants to appeal", .strCallerVisitorName = "Mr Driver",
            .strPhoneCallorVisit = "Visit", .strAddress = "2 Low Rd", .bitbehaviorAgitated = True, .intSourceType = 0, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub RecordPhoneCallVisitRecordsTheContact()
        Dim ticket = NewTicket(200)
        ' The contact is stored in tbl_PhoneCallVisit, linked to the returned event and the ticket
        ' with bit_Agitated = 1. The free text is saved as the event's note.
        Dim response = Call_(ticket, 200)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Mr Driver", Db.Scalar("SELECT nv_CallerVisitorName FROM tbl_PhoneCallVisit WHERE int_EventID = @p0 AND int_ObjectID = @p1 AND bit_Agitated = 1", CLng(response.ErrorMessage), ticket))
        Assert.Equal("Wants to appeal", Notes(response.ErrorMessage))
    End Sub

    <Fact>
    Public Sub RecordPhoneCallVisitShiftsItsCodes()
        ' Same two cases as AddNotes, but the codes are one higher: the stage mismatch gives "002"
        ' and the finish stage gives "003".
        Dim moved = Call_(NewTicket(201), 200)
        Assert.Equal("002", moved.ErrorCode)
        Assert.Equal("WSCancelledbyAnotherUser", moved.ErrorMessage)
        Dim closed = Call_(NewTicket(202), 202)
        Assert.Equal("003", closed.ErrorCode)
        Assert.Equal("WSActionNotPermitted", closed.ErrorMessage)
    End Sub

    Private Shared Function RemovePhotos(ByVal ticket As Long, ByVal stage As Integer, ByVal ids As String) As RemovePhotoResponseInfo
        ' intAttachePhotoIDs is a comma-separated id list. ImageCount is taken from it, so "5,7"
        ' sends 2.
        Return Soap.Call(GetType(RemovePhoto), "RemovePhoto", New RemovePhotoRequestInfo With {.intTicketID = CInt(ticket), .intAttendantID = 1,
            .strNotes = "Blurred", .dtEventDateTime = Now, .intStageId = stage, .nvStatus = "Photo removed", .intAttachePhotoIDs = ids,
            .ImageCount = ids.Split(","c).Length, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub RemovePhotoRemovesTheListedPhotos()
        Dim ticket = NewTicket(200)
        Dim a = AddPhotoRow(ticket, "a.jpg", {1})
        Dim b = AddPhotoRow(ticket, "b.jpg", {2})
        Dim c = AddPhotoRow(ticket, "c.jpg", {3})
        ' Photos a and c are removed and b is kept.
        Dim response = RemovePhotos(ticket, 200, a & "," & c)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Blurred", Notes(response.ErrorMessage))
        ' GROUP_CONCAT over rows whose bit_Removed is not set yields only b's id as text; for
        ' example, if b is 42 the result is "42". The removed rows therefore stay in the table.
        Assert.Equal(CStr(b), Db.Scalar("SELECT GROUP_CONCAT(int_AttachmentID) FROM tbl_ObjectAttachment WHERE int_ObjectID = @p0 AND NOT bit_Removed", ticket).ToString())

        ' The id "1" here is never reached. A stage mismatch gives "001" and the finish stage
        ' gives "002" before any photo is touched.
        Dim moved = RemovePhotos(NewTicket(201), 200, "1")
        Assert.Equal("001", moved.ErrorCode)
        Dim closed = RemovePhotos(NewTicket(202), 202, "1")
        Assert.Equal("002", closed.ErrorCode)
        Assert.Equal("WSFinishStateMovedState", closed.ErrorMessage)
    End Sub

    <Fact>
    Public Sub SaveHistoryDetailsChangesTheDescription()
        Dim id = AddPhotoRow(NewTicket(200), "a.jpg", {1})
        ' The row is addressed by attachment id and type together. With a matching type 'P', the
        ' description is replaced.
        Dim response As saveHistoryDetailsResponseInfo = Soap.Call(GetType(SaveHistoryDetails), "saveHistoryDetails",
            New saveHistoryDetailsRequestInfo With {.strAttachmentType = "P", .intAttachmentId = CInt(id), .ntxtTextDesc = "Rear view"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal("Rear view", Db.Scalar("SELECT nt_TextDesc FROM tbl_ObjectAttachment WHERE int_AttachmentID = @p0", id))

        ' The same id sent as type 'V' does not match the photo row, and the service answers
        ' "50000" with "001" in ErrorMessage.
        response = Soap.Call(GetType(SaveHistoryDetails), "saveHistoryDetails",
            New saveHistoryDetailsRequestInfo With {.strAttachmentType = "V", .intAttachmentId = CInt(id), .ntxtTextDesc = "x"})
        Assert.Equal("50000", response.ErrorCode)
        Assert.Equal("001", response.ErrorMessage)
    End Sub

    Private Shared Function Mark(ByVal ticket As Long, ByVal stage As Integer, ByVal nextStage As Integer, Optional ByVal operation As Integer = 200) As ConfigurableMarkResponseInfo
        ' Besides the stage move, the request names a date column and a text column on tbl_Ticket,
        ' with values to write. operation defaults to 200, and the undo test relies on that.
        Return Soap.Call(GetType(ConfigurableMark), "ConfigurableMark", New ConfigurableMarkRequestInfo With {.intAttendantId = 1, .intTicketID = CInt(ticket),
            .intStageID = stage, .dtEventDateTime = Now, .strNotes = "Reviewed", .nvStatus = "Reviewed", .nvDesc = "Review done", .intNextStageID = nextStage,
            .bitSaveStageID = True, .intOperationId = operation, .nvLocaleID = "en-GB", .bitCalendarVisible = True, .nvUpdateDateColumn = "dt_HearingDate",
            .dtUpdateDateColumnValue = New Date(2031, 3, 4), .bitField1Visible = True, .nvUpdateField1Column = "nv_VRM", .nvField1 = "MK11 ABC"})
    End Function

    <Fact>
    Public Sub ConfigurableMarkMovesTheTicketAndSetsItsFields()
        Dim ticket = NewTicket(200)
        ' One call moves the ticket to 201, writes the sent date into dt_HearingDate and the sent
        ' text into nv_VRM, and saves strNotes on the returned event.
        Dim response = Mark(ticket, 200, 201)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(201, Stage(ticket))
        Assert.Equal(New Date(2031, 3, 4), CDate(Db.Scalar("SELECT dt_HearingDate FROM tbl_Ticket WHERE int_TicketID = @p0", ticket)))
        Assert.Equal("MK11 ABC", Db.Scalar("SELECT nv_VRM FROM tbl_Ticket WHERE int_TicketID = @p0", ticket))
        Assert.Equal("Reviewed", Notes(response.ErrorMessage))
    End Sub

    <Fact>
    Public Sub ConfigurableActionsCheckStageNextStageAndFinish()
        ' The checks run in this order. A claimed stage that differs from the stored one gives
        ' "001". A matching stage but a move from 201 to 200, which is not a seeded transition,
        ' gives "100". A ticket at finish stage 202 gives "002".
        Dim moved = Mark(NewTicket(201), 200, 201)
        Assert.Equal("001", moved.ErrorCode)
        Assert.Equal("ActionNotPermitted", moved.ErrorMessage)
        Dim notAllowed = Mark(NewTicket(201), 201, 200)
        Assert.Equal("100", notAllowed.ErrorCode)
        Assert.Equal("WSPCNMovedToAnotherStage", notAllowed.ErrorMessage)
        Dim closed = Mark(NewTicket(202), 202, 202)
        Assert.Equal("002", closed.ErrorCode)
        Assert.Equal("This ticket is at a finish stage; no further action is allowed.", closed.ErrorMessage)
    End Sub

    Private Shared Function Assign(ByVal ticket As Long, ByVal column As String) As ConfigurableAssignResponseInfo
        ' The column to update is passed by name in nvUpdateIDColumn, with its new id value.
        Return Soap.Call(GetType(ConfigurableAssign), "ConfigurableAssign", New ConfigurableAssignRequestInfo With {.intAttendantId = 1,
            .intTicketID = CInt(ticket), .intStageID = 200, .dtEventDateTime = Now, .strNotes = "To Anna", .nvStatus = "Assigned",
            .nvUpdateIDColumn = column, .intUpdateIDColumnValue = 1, .bitResetCurrentAssignment = True, .nvLocaleID = "en-GB", .nvDesc = "Assigned"})
    End Function

    <Fact>
    Public Sub ConfigurableAssignSetsTheNamedIdColumn()
        Dim ticket = NewTicket(200)
        Dim response = Assign(ticket, "int_AssignedTo")
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(1, CInt(Db.Scalar("SELECT int_AssignedTo FROM tbl_Ticket WHERE int_TicketID = @p0", ticket)))
        Assert.Equal("To Anna", Notes(response.ErrorMessage))

        ' A column name that does not exist is refused with "110" instead of being written.
        Dim wrong = Assign(ticket, "int_NoSuchColumn")
        Assert.Equal("110", wrong.ErrorCode)
        Assert.Equal("WSInvOperParameters", wrong.ErrorMessage)
    End Sub

    Private Shared Function CaseAction(ByVal ticket As Long, ByVal caseNumber As String, ByVal operation As Integer) As ConfigurableCaseResponseInfo
        ' Opens a case with type 3 under the given operation id and case number.
        Return Soap.Call(GetType(ConfigurableCase), "ConfigurableCase", New ConfigurableCaseRequestInfo With {.intAttendantId = 1,
            .intTicketID = CInt(ticket), .intStageID = 200, .dtEventDateTime = Now, .strNotes = "Case opened", .nvStatus = "Case",
            .intOperationId = operation, .nvLocaleID = "en-GB", .nvCaseNumber = caseNumber, .nvCaseDate = New Date(2030, 1, 2), .intCaseTypeID = 3})
    End Function

    <Fact>
    Public Sub ConfigurableCaseAddsTheCaseOnceAndKeepsNumbersUnique()
        Dim ticket = NewTicket(200)
        Dim number = "K" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' The case number is "K" plus ten random hex digits, so it is unused before the first
        ' call.
        Dim response = CaseAction(ticket, number, 701)
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(number, Db.Scalar("SELECT nv_CaseNumber FROM tbl_TicketCase WHERE int_EventID = @p0 AND int_TicketID = @p1 AND int_CaseTypeID = 3", CLng(response.ErrorMessage), ticket))

        ' A second case on the same ticket under the same operation is refused with "003", even
        ' with a different number.
        Dim again = CaseAction(ticket, number & "b", 701)
        Assert.Equal("003", again.ErrorCode)
        Assert.Equal("ValidateAppeal", again.ErrorMessage)

        ' Reusing the number on another ticket is refused with "002", even under a different
        ' operation.
        Dim duplicate = CaseAction(NewTicket(200), number, 702)
        Assert.Equal("002", duplicate.ErrorCode)
        Assert.Equal("This case number is already in use.", duplicate.ErrorMessage)
    End Sub

    <Fact>
    Public Sub ConfigurableClampRemRecordsTheRemoval()
        Dim ticket = NewTicket(200)
        ' Besides the move to 202, the request sets the enforcement vehicle, pound and
        ' clamp-removal stage. CONCAT_WS joins those three columns with '|' for a single
        ' comparison.
        Dim response As ConfigurableClampRemResponseInfo = Soap.Call(GetType(ConfigurableClampRem), "ConfigurableClampRem", New ConfigurableClampRemRequestInfo With {
            .intAttendantId = 1, .intTicketID = CInt(ticket), .intStageID = 200, .dtEventDateTime = Now, .strNotes = "Towed", .nvStatus = "Removed",
            .intNextStageID = 202, .bitSaveStageID = True, .nvLocaleID = "en-GB", .intNextClampRemStage = 4, .nvEnforcementVehicleValue = "Truck 7",
            .nvTextFieldValue = "Bay 3", .nvPoundValue = "North pound"})
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(202, Stage(ticket))
        Assert.Equal("Truck 7|North pound|4", Db.Scalar("SELECT CONCAT_WS('|', nv_EnforcementVehicle, nv_Pound, int_ClampRemStageID) FROM tbl_Ticket WHERE int_TicketID = @p0", ticket))
        Assert.Equal("Towed", Notes(response.ErrorMessage))
    End Sub

    <Fact>
    Public Sub UndoLastActionReversesTheLastStageChange()
        Dim ticket = NewTicket(200)
        ' The event id from Mark's ErrorMessage names the action to undo.
        Dim eventId = CInt(Mark(ticket, 200, 201).ErrorMessage)
        Dim response As UndoLastActionResponseInfo = Soap.Call(GetType(UndoLastAction), "UndoLastAction", New UndoLastActionRequestInfo With {
            .intSourceTypeID = 0, .intObjectID = CInt(ticket), .int_UndoRecordID = eventId, .intAttendantID = 1, .strNotes = "Wrong ticket", .nvLocaleID = "en-GB"})
        ' Undoing returns the ticket from 201 to 200, sets bit_Undone on the original event, and
        ' saves the notes on a new event whose id is returned.
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(200, Stage(ticket))
        Assert.Equal(1UL, Convert.ToUInt64(Db.Scalar("SELECT bit_Undone FROM tbl_Event WHERE int_EventID = @p0", eventId)))
        Assert.Equal("Wrong ticket", Notes(response.ErrorMessage))
    End Sub

    Private Shared Function Undo(ByVal ticket As Long, ByVal eventId As Integer) As UndoLastActionResponseInfo
        ' Sends no notes, since these calls are expected to be refused.
        Return Soap.Call(GetType(UndoLastAction), "UndoLastAction", New UndoLastActionRequestInfo With {
            .intSourceTypeID = 0, .intObjectID = CInt(ticket), .int_UndoRecordID = eventId, .intAttendantID = 1, .nvLocaleID = "en-GB"})
    End Function

    <Fact>
    Public Sub UndoLastActionNeedsTheLastUndoableEvent()
        Dim ticket = NewTicket(200)
        ' The second mark uses operation 299 instead of the default 200.
        Dim first = CInt(Mark(ticket, 200, 201).ErrorMessage)
        Dim second = CInt(Mark(ticket, 201, 202, 299).ErrorMessage)
        ' Undoing the earlier of two events gives "001", so only the latest one qualifies. Undoing
        ' the latest one, made under operation 299, gives "002" NoSPNameConfigured. Undoing an
        ' event that belongs to another ticket gives "003".
        Dim later = Undo(ticket, first)
        Assert.Equal("001", later.ErrorCode)
        Assert.Equal("OperationCancelledByUser", later.ErrorMessage)
        Dim notConfigured = Undo(ticket, second)
        Assert.Equal("002", notConfigured.ErrorCode)
        Assert.Equal("NoSPNameConfigured", notConfigured.ErrorMessage)
        Dim unknown = Undo(NewTicket(200), second)
        Assert.Equal("003", unknown.ErrorCode)
        Assert.Equal("UnknownErrorRaised", unknown.ErrorMessage)
    End Sub

    Private Shared Function Action(ByVal ticket As Long, ByVal stage As Integer, ByVal xml As String) As configurableActionResponseInfo
        ' Runs the named stored procedure with two type/value pairs and the XML block. Param1 asks
        ' for next stage 201.
        Return Soap.Call(GetType(ConfigurableAction), "ConfigurableAction", New configurableActionRequestInfo With {.intAttendantID = 1,
            .intTicketID = CInt(ticket), .intStageID = stage, .dtEventDateTime = Now, .strUserNote = "Escalated", .nvLocaleId = "en-GB",
            .nvCaseNumber = "C-9", .Param1Type = "NextStageID", .Param1Value = "201", .Param2Type = "Priority", .Param2Value = "High",
            .strStoredProcedureName = "GTKT_SP_ConfigurableActionRecord", .xmlParams = xml})
    End Function

    Private Shared Function FieldXml(ByVal ticket As Long, ByVal field As String, ByVal value As String) As String
        ' Builds the parameter block the action reads: object id, field column, update procedure
        ' and field value. Values are concatenated as they are, so they must not contain quotes,
        ' '<' or '&'.
        Return "<ParamBlock><param name=""ObjectID"" value=""" & ticket & """/><param name=""FieldType1"" value=""" & field & """/>" &
            "<param name=""UpdateSP1"" value=""GTKT_SP_UpdateTicketField""/><param name=""FieldValue1"" value=""" & value & """/></ParamBlock>"
    End Function

    <Fact>
    Public Sub ConfigurableActionRunsTheNamedProcedureAndFieldUpdates()
        Dim ticket = NewTicket(200)
        ' One call moves the ticket to 201 and writes nv_Desc from the case number and both
        ' parameter pairs. The XML field update then sets nv_VRM.
        Dim response = Action(ticket, 200, FieldXml(ticket, "nv_VRM", "CA12 XYZ"))
        Assert.Equal("000", response.ErrorCode)
        Assert.Equal(201, Stage(ticket))
        Assert.Equal("Case C-9; NextStageID=201; Priority=High", Db.Scalar("SELECT nv_Desc FROM tbl_Event WHERE int_EventID = @p0", CLng(response.ErrorMessage)))
        Assert.Equal("CA12 XYZ", Db.Scalar("SELECT nv_VRM FROM tbl_Ticket WHERE int_TicketID = @p0", ticket))

        ' The block still carries the first ticket's id. An unknown field name does not fail the
        ' action: it stays "000", and the field failure is appended to ErrorMessage.
        Dim badField = Action(NewTicket(200), 200, FieldXml(ticket, "nv_NoSuchField", "x"))
        Assert.Equal("000", badField.ErrorCode)
        Assert.Contains("ButSomeFieldUpdationFromPageToDatabaseWasFailed001", badField.ErrorMessage)

        ' With no XML and a stage mismatch, the action is refused with "001" ConfigBulkWSError1.
        Dim moved = Action(NewTicket(201), 200, Nothing)
        Assert.Equal("001", moved.ErrorCode)
        Assert.Equal("ConfigBulkWSError1", moved.ErrorMessage)
    End Sub

End Class
