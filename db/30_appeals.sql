-- Appeals, representations, statutory declarations, hearings and court files, pre-TMA and TMA 2004.
-- Each action moves a ticket from the stage the caller saw to the stage of that action (checked against the
-- next-allowed stages), records the event and notes, keeps the appeal, representation or stat dec record
-- of the ticket, and returns the name of the ticket's new stage.
USE torriza_council;

-- The ticket's next hearing date (also read by other areas).
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS dt_HearingDate DATETIME;

-- Stages 300..329: pre-TMA; 350..379: TMA 2004 (both: ticket stages).
INSERT INTO tbl_Stage (int_StageID, nv_StageName, bit_FinishState) VALUES
  (300, 'Awaiting representation', 0), (301, 'In representation', 0), (302, 'Notice of acceptance ready', 0),
  (303, 'Notice of rejection ready', 0), (304, 'In appeal', 0), (305, 'Appeal contested', 0),
  (306, 'Appeal not contested', 0), (307, 'Appeal postponement requested', 0), (308, 'Appeal allowed', 1),
  (309, 'Appeal refused', 0), (310, 'Appeal withdrawn', 0), (311, 'Statutory declaration received', 0),
  (312, 'Statutory declaration received out of time', 0), (313, 'Statutory declaration accepted', 1),
  (314, 'Statutory declaration rejected', 0), (315, 'Out of time statutory declaration accepted', 1),
  (316, 'Out of time statutory declaration rejected', 0), (318, 'Court decided for the council', 0),
  (319, 'Court decided for the appellant', 1),
  (350, 'Awaiting challenge (TMA 2004)', 0), (351, 'Informal representation received (TMA 2004)', 0),
  (352, 'Informal representation acknowledged (TMA 2004)', 0), (353, 'Informal representation accepted (TMA 2004)', 1),
  (354, 'Informal representation rejected (TMA 2004)', 0), (355, 'Formal representation received (TMA 2004)', 0),
  (356, 'In representation (TMA 2004)', 0), (357, 'Notice of acceptance ready (TMA 2004)', 0),
  (358, 'Notice of rejection ready (TMA 2004)', 0), (359, 'In appeal (TMA 2004)', 0),
  (360, 'Appeal contested (TMA 2004)', 0), (361, 'Appeal not contested (TMA 2004)', 0),
  (362, 'Appeal postponement requested (TMA 2004)', 0), (363, 'Hearing date set (TMA 2004)', 0),
  (364, 'Appeal allowed (TMA 2004)', 1), (365, 'Appeal refused (TMA 2004)', 0), (366, 'Appeal withdrawn (TMA 2004)', 0),
  (367, 'Statutory declaration received (TMA 2004)', 0), (368, 'Statutory declaration received out of time (TMA 2004)', 0),
  (369, 'Statutory declaration accepted (TMA 2004)', 1), (370, 'Statutory declaration rejected (TMA 2004)', 0),
  (371, 'Out of time statutory declaration accepted (TMA 2004)', 1),
  (372, 'Out of time statutory declaration rejected (TMA 2004)', 0);

INSERT INTO tbl_NextStage (int_StageID, int_NextStageID) VALUES
  -- pre-TMA: representation, notices, appeal, stat decs, court
  (300, 301), (300, 311), (300, 312), (301, 302), (301, 303), (303, 304), (303, 311), (303, 312),
  (304, 305), (304, 306), (304, 307), (304, 308), (304, 309), (304, 310),
  (305, 307), (305, 308), (305, 309), (305, 310), (305, 318), (305, 319), (306, 308),
  (307, 305), (307, 308), (307, 309), (307, 310), (307, 318), (307, 319),
  (311, 313), (311, 314), (312, 315), (312, 316), (314, 300), (316, 300),
  -- TMA 2004
  (350, 351), (350, 352), (350, 355), (350, 356), (350, 367), (350, 368), (351, 352), (351, 353), (351, 354),
  (352, 353), (352, 354), (354, 355), (354, 356), (354, 367), (354, 368),
  (355, 357), (355, 358), (356, 357), (356, 358), (358, 359), (358, 367), (358, 368),
  (359, 360), (359, 361), (359, 363), (359, 364), (359, 365), (359, 366),
  (360, 362), (360, 363), (360, 364), (360, 365), (360, 366), (360, 318), (360, 319), (361, 364),
  (362, 363), (362, 364), (362, 365), (362, 366), (362, 318), (362, 319),
  (363, 362), (363, 364), (363, 365), (363, 366), (363, 318), (363, 319),
  (367, 369), (367, 370), (368, 371), (368, 372), (370, 350), (372, 350);

-- How the life cycle reaches these flows: from the stages at which a ticket awaits them to their first stages; and
-- where a flow ends against the driver, on to the stage at which enforcement resumes (the letters printed after those
-- stages lead on as they do, db/50_letters.sql).
INSERT INTO tbl_NextStage (int_StageID, int_NextStageID) VALUES
  -- pre-TMA: representations against the notice to owner, statutory declarations against the registered debt
  (101, 300), (101, 301), (102, 300), (102, 301), (104, 311), (104, 312),
  -- TMA 2004: challenges against the PCN, formal representations against the NTO, stat decs against the registered debt
  (100, 350), (100, 351), (100, 352), (400, 355), (400, 356), (405, 367), (405, 368),
  -- appeal refused or withdrawn, court decided for the council: the charge certificate
  (309, 103), (310, 103), (318, 103), (318, 404), (365, 404), (366, 404);

-- Appeals to the adjudicator: one row per appeal, its status following the actions on it.
CREATE TABLE tbl_Appeal (
  int_AppealID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  bit_TMA2004 BIT NOT NULL DEFAULT 0,
  nv_Status VARCHAR(100) NOT NULL,
  bit_Letter BIT,
  int_AttendantID INT,
  int_EventID BIGINT,
  dt_Lodged DATETIME,
  dt_Updated DATETIME,
  dt_Closed DATETIME,
  KEY (int_TicketID)
);

-- Representations (pre-TMA; TMA 2004 informal and formal), with the driver's details when given.
CREATE TABLE tbl_Representation (
  int_RepresentationID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  bit_TMA2004 BIT NOT NULL DEFAULT 0,
  nv_Type VARCHAR(20) NOT NULL,
  nv_Status VARCHAR(100) NOT NULL,
  bit_Acknowledged BIT NOT NULL DEFAULT 0,
  int_AssignedTo INT,
  nv_DriverName VARCHAR(200), nv_DriverAddress1 VARCHAR(200), nv_DriverAddress2 VARCHAR(200),
  nv_DriverAddress3 VARCHAR(200), nv_DriverAddress4 VARCHAR(200), nv_DriverAddress5 VARCHAR(200),
  nv_DriverPostcode VARCHAR(200), nv_DriverCountry VARCHAR(200),
  int_AttendantID INT,
  int_EventID BIGINT,
  dt_Received DATETIME,
  dt_Updated DATETIME,
  dt_Closed DATETIME,
  KEY (int_TicketID)
);

-- Statutory declarations; int_FromStageID is where the ticket stood when the declaration came in.
CREATE TABLE tbl_StatDec (
  int_StatDecID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  bit_TMA2004 BIT NOT NULL DEFAULT 0,
  bit_OutOfTime BIT NOT NULL DEFAULT 0,
  nv_Status VARCHAR(100) NOT NULL,
  int_AssignedTo INT,
  mon_AmountOwned DECIMAL(19,4),
  mon_AmountPaid DECIMAL(19,4),
  int_FromStageID INT,
  int_AttendantID INT,
  int_EventID BIGINT,
  dt_Received DATETIME,
  dt_Updated DATETIME,
  dt_Closed DATETIME,
  KEY (int_TicketID)
);

CREATE TABLE tbl_HearingDate (
  int_HearingDateID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  bit_TMA2004 BIT NOT NULL DEFAULT 0,
  nv_CaseNumber VARCHAR(50),
  dt_HearingDate DATETIME,
  int_AttendantID INT,
  int_EventID BIGINT,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY (int_TicketID)
);

-- Court files uploaded for a hearing date (one per hearing date and file name).
CREATE TABLE tbl_CourtFile (
  int_CourtFileID INT AUTO_INCREMENT PRIMARY KEY,
  dt_CaseHearingDate DATE,
  nv_FileName VARCHAR(200),
  int_TicketCount INT,
  bi_FileData LONGBLOB,
  int_AttendantID INT,
  int_MenuID INT,
  int_EZoneID INT,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  dt_Modified DATETIME
);

-- Court results a ticket can be given; a result with a stage moves the ticket there.
CREATE TABLE tbl_CourtResultType (
  int_ResultID INT PRIMARY KEY,
  nv_Result VARCHAR(200) NOT NULL,
  int_NextStageID INT
);
INSERT INTO tbl_CourtResultType (int_ResultID, nv_Result, int_NextStageID) VALUES
  (1, 'Adjourned', NULL), (2, 'Decided for the council', 318), (3, 'Decided for the appellant', 319);

CREATE TABLE tbl_CourtResult (
  int_CourtResultID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  int_ResultID INT NOT NULL,
  int_AttendantID INT,
  int_EventID BIGINT,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY (int_TicketID)
);

DELIMITER //

-- The shared action of this file: the ticket must exist and not be cancelled (else 001) and stand at
-- p_StageID (else p_MovedCode: the code the caller maps to "moved by another user"); then core_Action
-- moves it to p_NextStageID when given (100 when not allowed) and records the event and notes.
CREATE PROCEDURE appeals_Move(p_TicketID BIGINT, p_StageID INT, p_NextStageID INT, p_MovedCode VARCHAR(3),
  p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_Status VARCHAR(200), OUT p_EventID BIGINT)
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_Cancelled INT;
  SELECT int_StageID, bit_Cancelled INTO v_Stage, v_Cancelled FROM tbl_Ticket WHERE int_TicketID = p_TicketID;
  IF v_Stage IS NULL OR v_Cancelled = 1 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  IF p_StageID IS NULL OR v_Stage <> p_StageID THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_MovedCode;
  END IF;
  CALL core_Action('Ticket', p_TicketID, p_StageID, p_NextStageID, p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID,
    p_Status, NULL, NULL, NULL, NULL, p_EventID);
END //

-- Gives the open appeal (p_Kind 'Appeal'), representation ('Representation') or stat dec ('StatDec') of a
-- ticket a new status, opening one when the ticket has none; p_Close closes it.
CREATE PROCEDURE appeals_SetStatus(p_Kind VARCHAR(20), p_TicketID BIGINT, p_TMA2004 BIT, p_Status VARCHAR(100),
  p_Close BIT, p_AttendantID INT, p_EventDateTime DATETIME, p_EventID BIGINT)
BEGIN
  DECLARE v_When DATETIME DEFAULT COALESCE(p_EventDateTime, NOW());
  IF p_Kind = 'Appeal' THEN
    UPDATE tbl_Appeal SET nv_Status = p_Status, dt_Updated = v_When, int_EventID = p_EventID,
      dt_Closed = IF(p_Close, v_When, NULL)
    WHERE int_TicketID = p_TicketID AND dt_Closed IS NULL ORDER BY int_AppealID DESC LIMIT 1;
    IF ROW_COUNT() = 0 THEN
      INSERT INTO tbl_Appeal (int_TicketID, bit_TMA2004, nv_Status, int_AttendantID, int_EventID, dt_Lodged, dt_Updated, dt_Closed)
      VALUES (p_TicketID, p_TMA2004, p_Status, p_AttendantID, p_EventID, v_When, v_When, IF(p_Close, v_When, NULL));
    END IF;
  ELSEIF p_Kind = 'Representation' THEN
    UPDATE tbl_Representation SET nv_Status = p_Status, dt_Updated = v_When, int_EventID = p_EventID,
      dt_Closed = IF(p_Close, v_When, NULL)
    WHERE int_TicketID = p_TicketID AND dt_Closed IS NULL ORDER BY int_RepresentationID DESC LIMIT 1;
    IF ROW_COUNT() = 0 THEN
      INSERT INTO tbl_Representation (int_TicketID, bit_TMA2004, nv_Type, nv_Status, int_AttendantID, int_EventID, dt_Received, dt_Updated, dt_Closed)
      VALUES (p_TicketID, p_TMA2004, 'Representation', p_Status, p_AttendantID, p_EventID, v_When, v_When, IF(p_Close, v_When, NULL));
    END IF;
  ELSE
    UPDATE tbl_StatDec SET nv_Status = p_Status, dt_Updated = v_When, int_EventID = p_EventID,
      dt_Closed = IF(p_Close, v_When, NULL)
    WHERE int_TicketID = p_TicketID AND dt_Closed IS NULL ORDER BY int_StatDecID DESC LIMIT 1;
    IF ROW_COUNT() = 0 THEN
      INSERT INTO tbl_StatDec (int_TicketID, bit_TMA2004, nv_Status, int_AttendantID, int_EventID, dt_Received, dt_Updated, dt_Closed)
      VALUES (p_TicketID, p_TMA2004, p_Status, p_AttendantID, p_EventID, v_When, v_When, IF(p_Close, v_When, NULL));
    END IF;
  END IF;
END //

-- An action that moves the ticket to p_NextStageID and sets the status of its appeal, representation or
-- stat dec; returns the name of the ticket's new stage.
CREATE PROCEDURE appeals_Step(p_Kind VARCHAR(20), p_TMA2004 BIT, p_TicketID BIGINT, p_StageID INT, p_NextStageID INT,
  p_MovedCode VARCHAR(3), p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT,
  p_Status VARCHAR(100), p_Close BIT)
BEGIN
  DECLARE v_Event BIGINT;
  CALL appeals_Move(p_TicketID, p_StageID, p_NextStageID, p_MovedCode, p_AttendantID, p_EventDateTime, p_Notes,
    p_ReasonID, p_Status, v_Event);
  CALL appeals_SetStatus(p_Kind, p_TicketID, p_TMA2004, p_Status, p_Close, p_AttendantID, p_EventDateTime, v_Event);
  SELECT s.nv_StageName FROM tbl_Ticket t JOIN tbl_Stage s ON s.int_StageID = t.int_StageID WHERE t.int_TicketID = p_TicketID;
END //

-- A representation received (pre-TMA in representation; TMA 2004 informal, acknowledged, formal).
CREATE PROCEDURE appeals_Representation(p_TMA2004 BIT, p_Type VARCHAR(20), p_Acknowledged BIT, p_TicketID BIGINT,
  p_StageID INT, p_NextStageID INT, p_MovedCode VARCHAR(3), p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT,
  p_ReasonID INT, p_Status VARCHAR(100), p_AssignedTo INT, p_DriverName VARCHAR(200), p_Address1 VARCHAR(200),
  p_Address2 VARCHAR(200), p_Address3 VARCHAR(200), p_Address4 VARCHAR(200), p_Address5 VARCHAR(200),
  p_Postcode VARCHAR(200), p_Country VARCHAR(200))
BEGIN
  DECLARE v_Event BIGINT;
  DECLARE v_When DATETIME DEFAULT COALESCE(p_EventDateTime, NOW());
  CALL appeals_Move(p_TicketID, p_StageID, p_NextStageID, p_MovedCode, p_AttendantID, p_EventDateTime, p_Notes,
    p_ReasonID, p_Status, v_Event);
  UPDATE tbl_Representation SET dt_Closed = v_When WHERE int_TicketID = p_TicketID AND dt_Closed IS NULL;
  INSERT INTO tbl_Representation (int_TicketID, bit_TMA2004, nv_Type, nv_Status, bit_Acknowledged, int_AssignedTo,
    nv_DriverName, nv_DriverAddress1, nv_DriverAddress2, nv_DriverAddress3, nv_DriverAddress4, nv_DriverAddress5,
    nv_DriverPostcode, nv_DriverCountry, int_AttendantID, int_EventID, dt_Received, dt_Updated)
  VALUES (p_TicketID, p_TMA2004, p_Type, p_Status, p_Acknowledged, p_AssignedTo, p_DriverName, p_Address1, p_Address2,
    p_Address3, p_Address4, p_Address5, p_Postcode, p_Country, p_AttendantID, v_Event, v_When, v_When);
  IF p_AssignedTo IS NOT NULL THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_AssignedTo WHERE int_TicketID = p_TicketID;
  END IF;
  SELECT nv_StageName FROM tbl_Stage WHERE int_StageID = p_NextStageID;
END //

-- An appeal lodged: the ticket moves into appeal and a new appeal record opens.
CREATE PROCEDURE appeals_Lodge(p_TMA2004 BIT, p_TicketID BIGINT, p_StageID INT, p_NextStageID INT, p_AttendantID INT,
  p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT)
BEGIN
  DECLARE v_Event BIGINT;
  DECLARE v_When DATETIME DEFAULT COALESCE(p_EventDateTime, NOW());
  CALL appeals_Move(p_TicketID, p_StageID, p_NextStageID, '002', p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID,
    'Marked in appeal', v_Event);
  UPDATE tbl_Appeal SET dt_Closed = v_When WHERE int_TicketID = p_TicketID AND dt_Closed IS NULL;
  INSERT INTO tbl_Appeal (int_TicketID, bit_TMA2004, nv_Status, int_AttendantID, int_EventID, dt_Lodged, dt_Updated)
  VALUES (p_TicketID, p_TMA2004, 'Lodged', p_AttendantID, v_Event, v_When, v_When);
  SELECT nv_StageName FROM tbl_Stage WHERE int_StageID = p_NextStageID;
END //

-- A statutory declaration received: in time or out of time, with the amounts owed and paid.
CREATE PROCEDURE appeals_StatDecReceived(p_TMA2004 BIT, p_InTimeStageID INT, p_OutOfTimeStageID INT,
  p_TicketID BIGINT, p_StageID INT, p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT,
  p_OutOfTime BIT, p_AssignedTo INT, p_AmountOwned VARCHAR(20), p_AmountPaid VARCHAR(20))
BEGIN
  DECLARE v_Event BIGINT;
  DECLARE v_When DATETIME DEFAULT COALESCE(p_EventDateTime, NOW());
  DECLARE v_Next INT DEFAULT IF(p_OutOfTime, p_OutOfTimeStageID, p_InTimeStageID);
  CALL appeals_Move(p_TicketID, p_StageID, v_Next, '002', p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID,
    IF(p_OutOfTime, 'Statutory declaration received out of time', 'Statutory declaration received'), v_Event);
  UPDATE tbl_StatDec SET dt_Closed = v_When WHERE int_TicketID = p_TicketID AND dt_Closed IS NULL;
  INSERT INTO tbl_StatDec (int_TicketID, bit_TMA2004, bit_OutOfTime, nv_Status, int_AssignedTo, mon_AmountOwned,
    mon_AmountPaid, int_FromStageID, int_AttendantID, int_EventID, dt_Received, dt_Updated)
  VALUES (p_TicketID, p_TMA2004, COALESCE(p_OutOfTime, 0), 'Received', p_AssignedTo, NULLIF(p_AmountOwned, ''),
    NULLIF(p_AmountPaid, ''), p_StageID, p_AttendantID, v_Event, v_When, v_When);
  IF p_AssignedTo IS NOT NULL THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_AssignedTo WHERE int_TicketID = p_TicketID;
  END IF;
  SELECT nv_StageName FROM tbl_Stage WHERE int_StageID = v_Next;
END //

-- Back from a rejected stat dec: to p_NewStageID, or else to where the ticket stood when the declaration came in.
CREATE PROCEDURE appeals_ReturnFromStatDec(p_TMA2004 BIT, p_TicketID BIGINT, p_StageID INT, p_NewStageID INT,
  p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT)
BEGIN
  DECLARE v_Next INT DEFAULT p_NewStageID;
  IF v_Next IS NULL THEN
    SELECT int_FromStageID INTO v_Next FROM tbl_StatDec WHERE int_TicketID = p_TicketID
    ORDER BY int_StatDecID DESC LIMIT 1;
  END IF;
  CALL appeals_Step('StatDec', p_TMA2004, p_TicketID, p_StageID, v_Next, '002', p_AttendantID, p_EventDateTime,
    p_Notes, p_ReasonID, 'Returned from rejected statutory declaration', 1);
END //

-- A hearing date (and case number) for the ticket's appeal; with p_NewStageID the ticket moves there.
CREATE PROCEDURE appeals_HearingDate(p_TMA2004 BIT, p_TicketID BIGINT, p_StageID INT, p_NewStageID INT,
  p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_CaseNumber VARCHAR(50), p_HearingDate DATETIME)
BEGIN
  DECLARE v_Event BIGINT;
  CALL appeals_Move(p_TicketID, p_StageID, p_NewStageID, '002', p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID,
    'Hearing date added', v_Event);
  INSERT INTO tbl_HearingDate (int_TicketID, bit_TMA2004, nv_CaseNumber, dt_HearingDate, int_AttendantID, int_EventID)
  VALUES (p_TicketID, p_TMA2004, p_CaseNumber, p_HearingDate, p_AttendantID, v_Event);
  UPDATE tbl_Ticket SET dt_HearingDate = p_HearingDate WHERE int_TicketID = p_TicketID;
  SELECT s.nv_StageName FROM tbl_Ticket t JOIN tbl_Stage s ON s.int_StageID = t.int_StageID WHERE t.int_TicketID = p_TicketID;
END //

-- pre-TMA ---------------------------------------------------------------------------------------------------

CREATE PROCEDURE GTKT_SP_MarkInRepresentation(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Representation(0, 'Representation', 0, p_intTicketID, p_intStageID, 301, '002', p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonID, 'Received', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_MarkNoticeOfAcceptanceReady(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonID INT, p_dtEventDateTime DATETIME, p_intStageID INT)
BEGIN
  CALL appeals_Step('Representation', 0, p_intTicketID, p_intStageID, 302, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Accepted', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkNoticeOfRejectionReady(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonID INT, p_dtEventDateTime DATETIME, p_intStageID INT)
BEGIN
  CALL appeals_Step('Representation', 0, p_intTicketID, p_intStageID, 303, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Rejected', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkInAppeal(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Lodge(0, p_intTicketID, p_intStageID, 304, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID);
END //

CREATE PROCEDURE GTKT_SP_AppealContested(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('Appeal', 0, p_intTicketID, p_intStageID, 305, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Contested', 0);
END //

CREATE PROCEDURE GTKT_SP_AppealNotContested(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('Appeal', 0, p_intTicketID, p_intStageID, 306, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Not contested', 0);
END //

CREATE PROCEDURE GTKT_SP_AppealPostponementRequest(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('Appeal', 0, p_intTicketID, p_intStageID, 307, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Postponement requested', 0);
END //

-- The hearing date stays on the ticket's current stage (pre-TMA sends no new stage).
CREATE PROCEDURE GTKT_SP_AddHearingDate(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvCaseNumber VARCHAR(50), p_dtHearingDate DATETIME)
BEGIN
  CALL appeals_HearingDate(0, p_intTicketID, p_intStageID, NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, p_nvCaseNumber, p_dtHearingDate);
END //

CREATE PROCEDURE GTKT_SP_MarkAppealAcceptanceReady(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonID INT, p_dtEventDateTime DATETIME, p_intStageID INT, p_bitLetter BIT)
BEGIN
  CALL appeals_Step('Appeal', 0, p_intTicketID, p_intStageID, 308, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Allowed', 1);
  UPDATE tbl_Appeal SET bit_Letter = p_bitLetter WHERE int_TicketID = p_intTicketID ORDER BY int_AppealID DESC LIMIT 1;
END //

CREATE PROCEDURE GTKT_SP_MarkAppealRejectionReady(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonID INT, p_dtEventDateTime DATETIME, p_intStageID INT, p_bitLetter BIT)
BEGIN
  CALL appeals_Step('Appeal', 0, p_intTicketID, p_intStageID, 309, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Refused', 1);
  UPDATE tbl_Appeal SET bit_Letter = p_bitLetter WHERE int_TicketID = p_intTicketID ORDER BY int_AppealID DESC LIMIT 1;
END //

CREATE PROCEDURE GTKT_SP_MarkAppealWithdrawn(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonId INT, p_dtEventDateTime DATETIME, p_intStageId INT)
BEGIN
  CALL appeals_Step('Appeal', 0, p_intTicketId, p_intStageId, 310, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonId, 'Withdrawn', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkStatutoryDecReceived(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_bitOutOfTime BIT, p_intUserAssignedTo INT,
  p_monAmountOwned VARCHAR(20), p_monAmountPaid VARCHAR(20))
BEGIN
  CALL appeals_StatDecReceived(0, 311, 312, p_intTicketID, p_intStageID, p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, p_bitOutOfTime, p_intUserAssignedTo, p_monAmountOwned, p_monAmountPaid);
END //

CREATE PROCEDURE GTKT_SP_MarkStatDecAccepted(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('StatDec', 0, p_intTicketID, p_intStageID, 313, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Accepted', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkStatDecRejected(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('StatDec', 0, p_intTicketID, p_intStageID, 314, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Rejected', 0);
END //

CREATE PROCEDURE GTKT_SP_MarkStatDecOOTAccepted(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('StatDec', 0, p_intTicketID, p_intStageID, 315, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Out of time accepted', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkStatDecOOTRejected(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('StatDec', 0, p_intTicketID, p_intStageID, 316, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Out of time rejected', 0);
END //

CREATE PROCEDURE GTKT_SP_ReturnFromStatDecRejected(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_intnewStageID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_ReturnFromStatDec(0, p_intTicketID, p_intStageID, p_intnewStageID, p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID);
END //

-- TMA 2004 --------------------------------------------------------------------------------------------------

CREATE PROCEDURE GTKT_SP_MarkInformalRepresentationReceivedTMA2004(p_intTicketId INT, p_intAttendantID INT,
  p_strNotes TEXT, p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_intUserAssignedTo INT,
  p_strDriverName VARCHAR(200), p_strDriverAddress1 VARCHAR(200), p_strDriverAddress2 VARCHAR(200),
  p_strDriverAddress3 VARCHAR(200), p_strDriverAddress4 VARCHAR(200), p_strDriverAddress5 VARCHAR(200),
  p_strDriverPostcode VARCHAR(200), p_strDriverCountry VARCHAR(200))
BEGIN
  CALL appeals_Representation(1, 'Informal', 0, p_intTicketId, p_intStageId, 351, '001', p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, 'Received', p_intUserAssignedTo, p_strDriverName, p_strDriverAddress1,
    p_strDriverAddress2, p_strDriverAddress3, p_strDriverAddress4, p_strDriverAddress5, p_strDriverPostcode, p_strDriverCountry);
END //

CREATE PROCEDURE GTKT_SP_MarkInRepresentationWithAcknowledgementTMA2004(p_intAttendantID INT, p_intTicketID INT,
  p_intStageID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_intAssignedTo INT)
BEGIN
  CALL appeals_Representation(1, 'Informal', 1, p_intTicketID, p_intStageID, 352, '002', p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonID, 'Acknowledged', p_intAssignedTo, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_MarkInformalRepresentationAcceptedTMA2004(p_intAttendantID INT, p_intTicketID INT,
  p_intStageID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('Representation', 1, p_intTicketID, p_intStageID, 353, '001', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Accepted', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkInformalRepresentationRejectedTMA2004(p_intAttendantID INT, p_intTicketID INT,
  p_intStageID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('Representation', 1, p_intTicketID, p_intStageID, 354, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Rejected', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkFormalRepresentationReceivedTMA2004(p_intTicketId INT, p_intAttendantID INT,
  p_strNotes TEXT, p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_intUserAssignedTo INT,
  p_strDriverName VARCHAR(200), p_strDriverAddress1 VARCHAR(200), p_strDriverAddress2 VARCHAR(200),
  p_strDriverAddress3 VARCHAR(200), p_strDriverAddress4 VARCHAR(200), p_strDriverAddress5 VARCHAR(200),
  p_strDriverPostcode VARCHAR(200), p_strDriverCountry VARCHAR(200))
BEGIN
  CALL appeals_Representation(1, 'Formal', 0, p_intTicketId, p_intStageId, 355, '001', p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, 'Received', p_intUserAssignedTo, p_strDriverName, p_strDriverAddress1,
    p_strDriverAddress2, p_strDriverAddress3, p_strDriverAddress4, p_strDriverAddress5, p_strDriverPostcode, p_strDriverCountry);
END //

CREATE PROCEDURE GTKT_SP_MarkInRepresentationTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvDriverName VARCHAR(200),
  p_nvDriverAddress1 VARCHAR(200), p_nvDriverAddress2 VARCHAR(200), p_nvDriverAddress3 VARCHAR(200),
  p_nvDriverAddress4 VARCHAR(200), p_nvDriverAddress5 VARCHAR(200), p_nvDriverPostcode VARCHAR(200),
  p_nvDriverCountry VARCHAR(200))
BEGIN
  CALL appeals_Representation(1, 'Formal', 0, p_intTicketID, p_intStageID, 356, '002', p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonID, 'Received', NULL, p_nvDriverName, p_nvDriverAddress1,
    p_nvDriverAddress2, p_nvDriverAddress3, p_nvDriverAddress4, p_nvDriverAddress5, p_nvDriverPostcode, p_nvDriverCountry);
END //

CREATE PROCEDURE GTKT_SP_MarkNoticeOfAcceptanceReadyTMA2004(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonID INT, p_dtEventDateTime DATETIME, p_intStageID INT)
BEGIN
  CALL appeals_Step('Representation', 1, p_intTicketID, p_intStageID, 357, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Accepted', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkNoticeOfRejectionReadyTMA2004(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonID INT, p_dtEventDateTime DATETIME, p_intStageID INT)
BEGIN
  CALL appeals_Step('Representation', 1, p_intTicketID, p_intStageID, 358, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Rejected', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkInAppealTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Lodge(1, p_intTicketID, p_intStageID, 359, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID);
END //

CREATE PROCEDURE GTKT_SP_AppealContestedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('Appeal', 1, p_intTicketID, p_intStageID, 360, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Contested', 0);
END //

CREATE PROCEDURE GTKT_SP_AppealNotContestedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('Appeal', 1, p_intTicketID, p_intStageID, 361, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Not contested', 0);
END //

CREATE PROCEDURE GTKT_SP_AppealPostponementRequestTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('Appeal', 1, p_intTicketID, p_intStageID, 362, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Postponement requested', 0);
END //

CREATE PROCEDURE GTKT_SP_AddHearingDateTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_intnewStageID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvCaseNumber VARCHAR(50),
  p_dtHearingDate DATETIME)
BEGIN
  CALL appeals_HearingDate(1, p_intTicketID, p_intStageID, p_intnewStageID, p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, p_nvCaseNumber, p_dtHearingDate);
END //

CREATE PROCEDURE GTKT_SP_MarkAppealAcceptanceReadyTMA2004(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonID INT, p_dtEventDateTime DATETIME, p_intStageID INT, p_bitLetter BIT)
BEGIN
  CALL appeals_Step('Appeal', 1, p_intTicketID, p_intStageID, 364, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Allowed', 1);
  UPDATE tbl_Appeal SET bit_Letter = p_bitLetter WHERE int_TicketID = p_intTicketID ORDER BY int_AppealID DESC LIMIT 1;
END //

CREATE PROCEDURE GTKT_SP_MarkAppealRejectionReadyTMA2004(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonID INT, p_dtEventDateTime DATETIME, p_intStageID INT, p_bitLetter BIT)
BEGIN
  CALL appeals_Step('Appeal', 1, p_intTicketID, p_intStageID, 365, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Refused', 1);
  UPDATE tbl_Appeal SET bit_Letter = p_bitLetter WHERE int_TicketID = p_intTicketID ORDER BY int_AppealID DESC LIMIT 1;
END //

CREATE PROCEDURE GTKT_SP_MarkAppealWithdrawnTMA2004(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intReasonId INT, p_dtEventDateTime DATETIME, p_intStageId INT)
BEGIN
  CALL appeals_Step('Appeal', 1, p_intTicketId, p_intStageId, 366, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonId, 'Withdrawn', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkStatutoryDecReceivedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_bitOutOfTime BIT, p_intUserAssignedTo INT,
  p_monAmountOwned VARCHAR(20), p_monAmountPaid VARCHAR(20))
BEGIN
  CALL appeals_StatDecReceived(1, 367, 368, p_intTicketID, p_intStageID, p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, p_bitOutOfTime, p_intUserAssignedTo, p_monAmountOwned, p_monAmountPaid);
END //

CREATE PROCEDURE GTKT_SP_MarkStatDecAcceptedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('StatDec', 1, p_intTicketID, p_intStageID, 369, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Accepted', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkStatDecRejectedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('StatDec', 1, p_intTicketID, p_intStageID, 370, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Rejected', 0);
END //

CREATE PROCEDURE GTKT_SP_MarkStatDecOOTAcceptedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('StatDec', 1, p_intTicketID, p_intStageID, 371, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Out of time accepted', 1);
END //

CREATE PROCEDURE GTKT_SP_MarkStatDecOOTRejectedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_Step('StatDec', 1, p_intTicketID, p_intStageID, 372, '002', p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID, 'Out of time rejected', 0);
END //

CREATE PROCEDURE GTKT_SP_ReturnFromStatDecRejectedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_intnewStageID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  CALL appeals_ReturnFromStatDec(1, p_intTicketID, p_intStageID, p_intnewStageID, p_intAttendantID, p_dtEventDateTime,
    p_strNotes, p_intReasonID);
END //

-- Court --------------------------------------------------------------------------------------------------

-- Adds a court file for a hearing date, or replaces the one of that date and file name ('insert-update');
-- p_Output returns its id.
CREATE PROCEDURE GTKT_SP_CourtFile(p_Operation VARCHAR(25), p_dt_CaseHearingDate DATE, p_nv_FileName VARCHAR(200),
  p_int_TicketCount INT, p_bi_FileData LONGBLOB, p_intAttendantID INT, p_intMenuID INT, OUT p_Output INT, p_intEZoneID INT)
BEGIN
  DECLARE v_Event BIGINT;
  SET p_Output = NULL;
  SELECT int_CourtFileID INTO p_Output FROM tbl_CourtFile
  WHERE dt_CaseHearingDate <=> p_dt_CaseHearingDate AND nv_FileName <=> p_nv_FileName LIMIT 1;
  IF p_Output IS NULL THEN
    INSERT INTO tbl_CourtFile (dt_CaseHearingDate, nv_FileName, int_TicketCount, bi_FileData, int_AttendantID, int_MenuID, int_EZoneID)
    VALUES (p_dt_CaseHearingDate, p_nv_FileName, p_int_TicketCount, p_bi_FileData, p_intAttendantID, p_intMenuID, p_intEZoneID);
    SET p_Output = LAST_INSERT_ID();
  ELSE
    UPDATE tbl_CourtFile SET int_TicketCount = p_int_TicketCount, bi_FileData = p_bi_FileData,
      int_AttendantID = p_intAttendantID, int_MenuID = p_intMenuID, int_EZoneID = p_intEZoneID, dt_Modified = NOW()
    WHERE int_CourtFileID = p_Output;
  END IF;
  CALL core_RecordEvent('CourtFile', p_Output, p_intAttendantID, NOW(), NULL, NULL, NULL, 'Court file added',
    p_nv_FileName, NULL, NULL, NULL, NULL, v_Event);
END //

-- Records a court result on a ticket: 001 the ticket is cancelled or missing; 003 no such result; 002 the
-- result's stage may not follow the ticket's current stage. Returns the result's name.
CREATE PROCEDURE GTKT_SP_CourtResult(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT, p_intResultID INT,
  p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_Cancelled INT;
  DECLARE v_Next INT;
  DECLARE v_Result VARCHAR(200);
  DECLARE v_Event BIGINT;
  SELECT int_StageID, bit_Cancelled INTO v_Stage, v_Cancelled FROM tbl_Ticket WHERE int_TicketID = p_intTicketId;
  IF v_Stage IS NULL OR v_Cancelled = 1 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  SELECT nv_Result, int_NextStageID INTO v_Result, v_Next FROM tbl_CourtResultType WHERE int_ResultID = p_intResultID;
  IF v_Result IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  IF v_Next IS NOT NULL AND NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = v_Stage AND int_NextStageID = v_Next) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL core_Action('Ticket', p_intTicketId, v_Stage, v_Next, p_intAttendantID, NOW(), p_strNotes, NULL,
    CONCAT('Court result: ', v_Result), NULL, NULL, NULL, NULL, v_Event);
  INSERT INTO tbl_CourtResult (int_TicketID, int_ResultID, int_AttendantID, int_EventID)
  VALUES (p_intTicketId, p_intResultID, p_intAttendantID, v_Event);
  UPDATE tbl_Appeal SET nv_Status = CONCAT('Court: ', v_Result), dt_Updated = NOW(), int_EventID = v_Event,
    dt_Closed = IF(v_Next IS NULL, NULL, NOW())
  WHERE int_TicketID = p_intTicketId AND dt_Closed IS NULL;
  SELECT v_Result;
END //

DELIMITER ;

-- The appeal evidence packs: which evidence (A..J) went with each, the case and the appellant.
CREATE TABLE tbl_EvidencePack (
  int_EvidencePackID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  int_EventID BIGINT,
  nv_Evidence VARCHAR(10),
  nv_CaseNumber VARCHAR(50),
  dt_CaseHearing DATETIME,
  nv_AddressType VARCHAR(100),
  nv_SelectedName VARCHAR(100),
  nv_TypeOfAppeal VARCHAR(20),
  nv_AppellantSurname VARCHAR(100),
  nv_AppellantInitials VARCHAR(100)
);

DELIMITER //

-- Records an evidence pack on a ticket at the stage sent (001), moving it on when asked (100 if the stage
-- may not follow), with its document when one is sent; returns the event id.
CREATE PROCEDURE GTKT_SP_EvidencePack(p_intAttendantID INT, p_int_TicketID BIGINT, p_intStageId INT, p_dtEventDateTime DATETIME,
  p_strNotes TEXT, p_intReasonId INT, p_nvStatus VARCHAR(20), p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT,
  p_intNextStageID INT, p_bitSaveStageID BOOLEAN, p_intOperationID INT, p_bitEvidA BOOLEAN, p_bitEvidB BOOLEAN,
  p_bitEvidC BOOLEAN, p_bitEvidD BOOLEAN, p_bitEvidE BOOLEAN, p_bitEvidF BOOLEAN, p_bitEvidG BOOLEAN, p_bitEvidH BOOLEAN,
  p_bitEvidI BOOLEAN, p_bitEvidJ BOOLEAN, p_nvCaseNumber VARCHAR(50), p_dtCaseHearingdt DATETIME, p_nvAddressType VARCHAR(100),
  p_nvSelectedName VARCHAR(100), p_nvTypeOfAppeal VARCHAR(20), p_nvAppellantSurname VARCHAR(100),
  p_nvAppellantInitials VARCHAR(100), p_bin_Attachment LONGBLOB, p_nv_OriginalFileName VARCHAR(100))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_Action('Ticket', p_int_TicketID, p_intStageId, IF(p_bitSaveStageID, p_intNextStageID, NULL), p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID, v_EventID);
  INSERT INTO tbl_EvidencePack (int_TicketID, int_EventID, nv_Evidence, nv_CaseNumber, dt_CaseHearing, nv_AddressType,
    nv_SelectedName, nv_TypeOfAppeal, nv_AppellantSurname, nv_AppellantInitials)
  VALUES (p_int_TicketID, v_EventID, CONCAT(IF(p_bitEvidA, 'A', ''), IF(p_bitEvidB, 'B', ''), IF(p_bitEvidC, 'C', ''),
    IF(p_bitEvidD, 'D', ''), IF(p_bitEvidE, 'E', ''), IF(p_bitEvidF, 'F', ''), IF(p_bitEvidG, 'G', ''), IF(p_bitEvidH, 'H', ''),
    IF(p_bitEvidI, 'I', ''), IF(p_bitEvidJ, 'J', '')), p_nvCaseNumber, p_dtCaseHearingdt, p_nvAddressType, p_nvSelectedName,
    p_nvTypeOfAppeal, p_nvAppellantSurname, p_nvAppellantInitials);
  IF p_bin_Attachment IS NOT NULL THEN
    INSERT INTO tbl_ObjectAttachment (nv_ObjectType, int_ObjectID, int_EventID, nv_AttachmentType, nv_OriginalFileName,
      bin_Attachment, int_AttendantID)
    VALUES ('Ticket', p_int_TicketID, v_EventID, 'D', p_nv_OriginalFileName, p_bin_Attachment, p_intAttendantID);
  END IF;
  SELECT CAST(v_EventID AS CHAR);
END //

DELIMITER ;
