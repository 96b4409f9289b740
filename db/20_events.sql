-- Events, history, notes, attachments (photo, audio, video, document), witnesses, phone calls and visits,
-- undo of the last action, and the configurable actions (mark, assign, case, clamp/removal, and the
-- procedures a ConfigurableAction request or a field update of BO_ConfigurableBulk names).
-- Source types sent by the callers: 0 ticket, 1 permit.
USE torriza_council;

ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS dt_HearingDate DATETIME;
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS int_ClampRemStageID INT;
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS nv_EnforcementVehicle VARCHAR(100);
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS nv_ClampRemText VARCHAR(100);
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS nv_Pound VARCHAR(100);

ALTER TABLE tbl_Event ADD COLUMN IF NOT EXISTS bit_Undone BIT NOT NULL DEFAULT 0;
ALTER TABLE tbl_Event ADD COLUMN IF NOT EXISTS int_OrganisationID INT;
ALTER TABLE tbl_Event ADD COLUMN IF NOT EXISTS nv_FormName VARCHAR(200);
ALTER TABLE tbl_Event ADD COLUMN IF NOT EXISTS mon_Amount DECIMAL(19,4);
ALTER TABLE tbl_Event ADD COLUMN IF NOT EXISTS mon_Balance DECIMAL(19,4);
ALTER TABLE tbl_Event ADD COLUMN IF NOT EXISTS bit_Payment BIT NOT NULL DEFAULT 0;
ALTER TABLE tbl_Event ADD COLUMN IF NOT EXISTS int_BatchID INT;

-- Attachments of an object; nv_AttachmentType: P photo, A audio, V video, D document.
CREATE TABLE tbl_ObjectAttachment (
  int_AttachmentID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_EventID BIGINT,
  nv_AttachmentType CHAR(1) NOT NULL,
  nv_OriginalFileName VARCHAR(500),
  bin_Attachment LONGBLOB,
  nt_TextDesc TEXT,
  int_AttendantID INT,
  bit_Removed BIT NOT NULL DEFAULT 0,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

-- The file extensions each attachment type accepts.
CREATE TABLE tbl_AttachmentFileType (
  nv_AttachmentType CHAR(1) NOT NULL,
  nv_Extension VARCHAR(10) NOT NULL,
  PRIMARY KEY (nv_AttachmentType, nv_Extension)
);

CREATE TABLE tbl_TicketWitness (
  int_WitnessID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  nv_WitnessName VARCHAR(100),
  nv_WitnessAddress VARCHAR(300),
  bit_StatementReq BIT NOT NULL DEFAULT 0,
  bit_PresenceReq BIT NOT NULL DEFAULT 0,
  int_EventID BIGINT,
  bit_Removed BIT NOT NULL DEFAULT 0,
  int_RemovedEventID BIGINT
);

CREATE TABLE tbl_PhoneCallVisit (
  int_PhoneCallVisitID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_EventID BIGINT,
  nv_CallerVisitorName VARCHAR(100),
  nv_PhoneCallOrVisit VARCHAR(15),
  nv_Address VARCHAR(120),
  bit_Normal BIT NOT NULL DEFAULT 0, bit_Agitated BIT NOT NULL DEFAULT 0, bit_Disrespectful BIT NOT NULL DEFAULT 0,
  bit_Racist BIT NOT NULL DEFAULT 0, bit_Abusive BIT NOT NULL DEFAULT 0, bit_Threatening BIT NOT NULL DEFAULT 0,
  bit_Violent BIT NOT NULL DEFAULT 0
);

CREATE TABLE tbl_TicketCase (
  int_CaseID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  nv_CaseNumber VARCHAR(50),
  dt_CaseDate DATETIME,
  int_CaseTypeID INT,
  int_ContactID INT,
  int_EventID BIGINT
);

-- The operations whose events can be undone, with the procedure that undoes them; it is called with
-- (object type, object id, event id, attendant id, notes, reason id).
CREATE TABLE tbl_UndoAction (
  int_OperationID INT PRIMARY KEY,
  nv_UndoProcedure VARCHAR(128) NOT NULL
);

INSERT INTO tbl_AttachmentFileType VALUES
  ('P', 'jpg'), ('P', 'jpeg'), ('P', 'png'), ('P', 'gif'), ('P', 'bmp'), ('P', 'tif'), ('P', 'tiff'),
  ('A', 'mp3'), ('A', 'wav'), ('A', 'wma'), ('A', 'm4a'), ('A', 'amr'), ('A', 'ogg'),
  ('V', 'mp4'), ('V', 'avi'), ('V', 'wmv'), ('V', 'mov'), ('V', '3gp'), ('V', 'mpg'), ('V', 'mpeg'),
  ('D', 'doc'), ('D', 'txt'), ('D', 'rtf'), ('D', 'eml'), ('D', 'pdf');

INSERT INTO tbl_Stage (int_StageID, nv_StageName, nv_ObjectType, bit_FinishState) VALUES
  (200, 'Under review', 'Ticket', 0), (201, 'Review complete', 'Ticket', 0), (202, 'Review closed', 'Ticket', 1),
  (210, 'Permit under review', 'Permit', 0), (211, 'Permit review closed', 'Permit', 1);
INSERT INTO tbl_NextStage (int_StageID, int_NextStageID) VALUES (200, 201), (200, 202), (201, 202), (210, 211);

INSERT INTO tbl_UndoAction (int_OperationID, nv_UndoProcedure) VALUES (200, 'ev_UndoStageChange');

DELIMITER //

-- The object type of a caller's source type.
CREATE FUNCTION ev_ObjectType(p_SourceType INT) RETURNS VARCHAR(50) DETERMINISTIC
  RETURN IF(p_SourceType = 1, 'Permit', 'Ticket') //

-- The object's current stage, or NULL when it does not exist or is cancelled.
CREATE FUNCTION ev_LiveStage(p_ObjectType VARCHAR(50), p_ObjectID BIGINT) RETURNS INT READS SQL DATA
BEGIN
  DECLARE v_Stage INT;
  IF p_ObjectType = 'Permit' THEN
    SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Permit WHERE int_PermitID = p_ObjectID;
  ELSE
    SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_ObjectID;
  END IF;
  RETURN v_Stage;
END //

-- Checks an object for the callers whose codes differ from core_CheckStage's: p_CancelledCode when it is
-- missing or cancelled, p_MovedCode when it is not at p_StageID, p_FinishCode (when given) at a finish stage.
CREATE PROCEDURE ev_CheckObject(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_StageID INT,
  p_CancelledCode VARCHAR(200), p_MovedCode VARCHAR(200), p_FinishCode VARCHAR(200))
BEGIN
  DECLARE v_Stage INT DEFAULT ev_LiveStage(p_ObjectType, p_ObjectID);
  IF v_Stage IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_CancelledCode;
  END IF;
  IF p_StageID IS NULL OR v_Stage <> p_StageID THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_MovedCode;
  END IF;
  IF p_FinishCode IS NOT NULL AND EXISTS (SELECT 1 FROM tbl_Stage WHERE int_StageID = v_Stage AND bit_FinishState) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_FinishCode;
  END IF;
END //

-- The configurable actions' "002|text": no action on a ticket at a finish stage.
CREATE PROCEDURE ev_CheckNotFinished(p_StageID INT)
BEGIN
  IF EXISTS (SELECT 1 FROM tbl_Stage WHERE int_StageID = p_StageID AND bit_FinishState) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002|This ticket is at a finish stage; no further action is allowed.';
  END IF;
END //

-- Whether a request may name this ticket column for an update (its key and stages have their own rules).
CREATE FUNCTION ev_IsTicketField(p_Column VARCHAR(64)) RETURNS BOOLEAN READS SQL DATA
  RETURN p_Column NOT IN ('int_TicketID', 'int_StageID', 'int_PreviousStageID', 'bit_Cancelled')
    AND EXISTS (SELECT 1 FROM information_schema.COLUMNS
                WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = 'tbl_Ticket' AND COLUMN_NAME = p_Column) //

-- Sets the ticket column a request names (checked with ev_IsTicketField, else p_ErrorCode); the value is a parameter.
CREATE PROCEDURE ev_SetTicketField(p_TicketID BIGINT, p_Column VARCHAR(64), p_Value TEXT, p_ErrorCode VARCHAR(200))
BEGIN
  IF p_Column IS NULL OR NOT ev_IsTicketField(p_Column) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_ErrorCode;
  END IF;
  SET @ev_sql = CONCAT('UPDATE tbl_Ticket SET `', p_Column, '` = ? WHERE int_TicketID = ?');
  PREPARE ev_stmt FROM @ev_sql;
  EXECUTE ev_stmt USING p_Value, p_TicketID;
  DEALLOCATE PREPARE ev_stmt;
END //

-- Stores an attachment of type p_Type after the object and file checks (codes: cancelled, moved, and
-- '001' for a file type the type does not accept) and records its event; returns the attachment id.
CREATE PROCEDURE ev_AddAttachment(p_Type CHAR(1), p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_StageID INT,
  p_NextStageID INT, p_AttendantID INT, p_EventDateTime DATETIME, p_ReasonID INT, p_Attachment LONGBLOB, p_TextDesc TEXT,
  p_FileName VARCHAR(500), p_Status VARCHAR(200), p_Desc VARCHAR(1000), p_EventTypeID INT, p_EventDescID INT,
  p_OperationID INT, OUT p_AttachmentID BIGINT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL ev_CheckObject(p_ObjectType, p_ObjectID, p_StageID, '002', '003', NULL);
  IF p_FileName IS NULL OR NOT EXISTS (SELECT 1 FROM tbl_AttachmentFileType WHERE nv_AttachmentType = p_Type
       AND nv_Extension = LOWER(SUBSTRING_INDEX(p_FileName, '.', -1)) AND p_FileName LIKE '%.%') THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  CALL core_Action(p_ObjectType, p_ObjectID, p_StageID, p_NextStageID, p_AttendantID, p_EventDateTime, p_TextDesc,
    p_ReasonID, p_Status, p_Desc, p_EventTypeID, p_EventDescID, p_OperationID, v_EventID);
  INSERT INTO tbl_ObjectAttachment (nv_ObjectType, int_ObjectID, int_EventID, nv_AttachmentType, nv_OriginalFileName,
    bin_Attachment, nt_TextDesc, int_AttendantID)
  VALUES (p_ObjectType, p_ObjectID, v_EventID, p_Type, p_FileName, p_Attachment, p_TextDesc, p_AttendantID);
  SET p_AttachmentID = LAST_INSERT_ID();
END //

CREATE PROCEDURE GTKT_SP_AttachedPhoto(p_intTicketID INT, p_intAttendantID INT, p_intStageID INT, p_dtEventDateTime DATETIME,
  p_intReasonID INT, p_bin_Attachment LONGBLOB, p_ntxt_TextDesc TEXT, p_nv_OriginalFileName VARCHAR(500), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_ID BIGINT;
  CALL ev_AddAttachment('P', 'Ticket', p_intTicketID, p_intStageID, NULL, p_intAttendantID, p_dtEventDateTime, p_intReasonID,
    p_bin_Attachment, p_ntxt_TextDesc, p_nv_OriginalFileName, 'Photo attached', p_nv_OriginalFileName, NULL, NULL, NULL, v_ID);
  SELECT CAST(v_ID AS CHAR);
END //

CREATE PROCEDURE GTKT_SP_AttachedAudio(p_intTicketID INT, p_intAttendantID INT, p_intStageID INT, p_dtEventDateTime DATETIME,
  p_intReasonID INT, p_bin_Attachment LONGBLOB, p_ntxt_TextDesc TEXT, p_nv_OriginalFileName VARCHAR(500), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_ID BIGINT;
  CALL ev_AddAttachment('A', 'Ticket', p_intTicketID, p_intStageID, NULL, p_intAttendantID, p_dtEventDateTime, p_intReasonID,
    p_bin_Attachment, p_ntxt_TextDesc, p_nv_OriginalFileName, 'Audio attached', p_nv_OriginalFileName, NULL, NULL, NULL, v_ID);
  SELECT CAST(v_ID AS CHAR);
END //

CREATE PROCEDURE GTKT_SP_AttachedVideo(p_intTicketID INT, p_intAttendantID INT, p_intStageID INT, p_dtEventDateTime DATETIME,
  p_intReasonID INT, p_bin_Attachment LONGBLOB, p_ntxt_TextDesc TEXT, p_nv_OriginalFileName VARCHAR(500), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_ID BIGINT;
  CALL ev_AddAttachment('V', 'Ticket', p_intTicketID, p_intStageID, NULL, p_intAttendantID, p_dtEventDateTime, p_intReasonID,
    p_bin_Attachment, p_ntxt_TextDesc, p_nv_OriginalFileName, 'Video attached', p_nv_OriginalFileName, NULL, NULL, NULL, v_ID);
  SELECT CAST(v_ID AS CHAR);
END //

-- A document on any object (source type); with a next stage the object moves there (100 when not allowed),
-- with a clamp/removal stage the ticket's clamp/removal stage is set. Returns the attachment id.
CREATE PROCEDURE GTKT_SP_AddDocumentGeneric(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_nvOriginalFileName VARCHAR(500), p_binAttachment LONGBLOB, p_intStageID INT, p_bitPayment BIGINT, p_intReasonID INT,
  p_intSourceType INT, p_intOperationID INT, p_pstrDescCol VARCHAR(200), p_pintEventDescID INT, p_pintEventTypeID INT,
  p_pstrStatus VARCHAR(50), p_nvLocaleID VARCHAR(10), p_int_ClampRemStage INT, p_intNextstageId INT)
BEGIN
  DECLARE v_ID BIGINT;
  DECLARE v_Type VARCHAR(50) DEFAULT ev_ObjectType(p_intSourceType);
  CALL ev_AddAttachment('D', v_Type, p_intTicketID, p_intStageID, p_intNextstageId, p_intAttendantID, NULL, p_intReasonID,
    p_binAttachment, p_strNotes, p_nvOriginalFileName, COALESCE(NULLIF(p_pstrStatus, ''), 'Document attached'),
    COALESCE(NULLIF(p_pstrDescCol, ''), p_nvOriginalFileName), p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_ID);
  IF v_Type = 'Ticket' AND p_int_ClampRemStage IS NOT NULL AND p_int_ClampRemStage <> 0 THEN
    UPDATE tbl_Ticket SET int_ClampRemStageID = p_int_ClampRemStage WHERE int_TicketID = p_intTicketID;
  END IF;
  SELECT CAST(v_ID AS CHAR);
END //

-- Reads attachments: by type and id (the bytes), by id (bytes and file name), a ticket's photo ids, and
-- (positional caller: ticket number first) a ticket's photographs by ticket number with a status per row;
-- a row with response_code '100' is a status only.
CREATE PROCEDURE GTKT_SP_Attachments(p_nvticketNumber VARCHAR(50), p_nvOperation VARCHAR(100), p_intAttachmentId INT,
  p_nvAttachmentType VARCHAR(2), p_int_TicketID BIGINT)
BEGIN
  DECLARE v_TicketID BIGINT;
  CASE p_nvOperation
    WHEN 'getBinaryDataByTypeByAttachmentId' THEN
      SELECT bin_Attachment FROM tbl_ObjectAttachment
      WHERE int_AttachmentID = p_intAttachmentId AND nv_AttachmentType = p_nvAttachmentType;
    WHEN 'getBinaryDataByAttachmentId' THEN
      SELECT bin_Attachment, nv_OriginalFileName FROM tbl_ObjectAttachment WHERE int_AttachmentID = p_intAttachmentId;
    WHEN 'getPhotoIdCollectionByEventId' THEN
      SELECT int_AttachmentID FROM tbl_ObjectAttachment
      WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = p_int_TicketID AND nv_AttachmentType = 'P' AND NOT bit_Removed
      ORDER BY int_AttachmentID;
    WHEN 'GetPhotographs' THEN
      SELECT int_TicketID INTO v_TicketID FROM tbl_Ticket WHERE nv_PCNNumber = p_nvticketNumber LIMIT 1;
      IF v_TicketID IS NULL THEN
        SELECT '100' AS response_code, 'ERROR' AS response_level, 'Ticket not found' AS response_message;
      ELSEIF NOT EXISTS (SELECT 1 FROM tbl_ObjectAttachment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = v_TicketID
                         AND nv_AttachmentType = 'P' AND NOT bit_Removed AND bin_Attachment IS NOT NULL) THEN
        SELECT '100' AS response_code, 'INFO' AS response_level, 'No photographs for this ticket' AS response_message;
      ELSE
        SELECT '000' AS response_code, 'INFO' AS response_level, 'OK' AS response_message, p_nvticketNumber AS nvticketNumber,
          bin_Attachment AS Img, nv_OriginalFileName AS ImageName
        FROM tbl_ObjectAttachment
        WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = v_TicketID AND nv_AttachmentType = 'P' AND NOT bit_Removed
          AND bin_Attachment IS NOT NULL
        ORDER BY int_AttachmentID;
      END IF;
  END CASE;
END //

-- Changes the description of an attachment (P, A, V or D). 001: no such attachment.
CREATE PROCEDURE GTKT_SP_saveHistoryDetails(p_nvAttachmentType CHAR(1), p_intAttachmentId INT, p_ntxtTextDesc TEXT)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM tbl_ObjectAttachment WHERE int_AttachmentID = p_intAttachmentId AND nv_AttachmentType = p_nvAttachmentType) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  UPDATE tbl_ObjectAttachment SET nt_TextDesc = p_ntxtTextDesc
  WHERE int_AttachmentID = p_intAttachmentId AND nv_AttachmentType = p_nvAttachmentType;
END //

-- Removes the listed photos (comma-separated ids) of a ticket. 001: moved or cancelled; 002: at a finish
-- stage; with bitSaveStageID the ticket moves to the next stage (100 when not allowed). Returns the event id.
CREATE PROCEDURE GTKT_SP_RemovePhoto(p_int_TicketID BIGINT, p_intAttendantID INT, p_strNotes TEXT, p_intReasonId INT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_nvStatus VARCHAR(200), p_nvDesc VARCHAR(1000), p_intEventTypeID INT,
  p_intEventDescID INT, p_intAttachePhotoIDs VARCHAR(4000), p_PhotoCount BIGINT, p_intOperationID BIGINT,
  p_intNextStageID BIGINT, p_bitSaveStageID BOOLEAN, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL ev_CheckObject('Ticket', p_int_TicketID, p_intStageId, '001', '001', '002');
  CALL core_Action('Ticket', p_int_TicketID, p_intStageId, IF(p_bitSaveStageID, p_intNextStageID, NULL), p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, COALESCE(NULLIF(p_nvStatus, ''), 'Photo removed'), p_nvDesc,
    p_intEventTypeID, p_intEventDescID, p_intOperationID, v_EventID);
  UPDATE tbl_ObjectAttachment SET bit_Removed = 1
  WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = p_int_TicketID AND nv_AttachmentType = 'P'
    AND FIND_IN_SET(int_AttachmentID, REPLACE(p_intAttachePhotoIDs, ' ', '')) > 0;
  SELECT CAST(v_EventID AS CHAR);
END //

-- Notes on any object (source type). 001: moved or cancelled; 002: not permitted at its stage (a finish
-- stage). A ticket is assigned to the user given. Returns the event id.
CREATE PROCEDURE GTKT_SP_AddNotesGeneric(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT, p_intUserAssignedTo INT,
  p_intStageId INT, p_intReasonId INT, p_intSourceType INT, p_pstrDescCol VARCHAR(200), p_pintEventDescID INT,
  p_pintEventTypeID INT, p_intOperationID INT, p_pstrStatus VARCHAR(50), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Type VARCHAR(50) DEFAULT ev_ObjectType(p_intSourceType);
  CALL ev_CheckObject(v_Type, p_intTicketId, p_intStageId, '001', '001', '002');
  IF v_Type = 'Ticket' AND p_intUserAssignedTo IS NOT NULL AND p_intUserAssignedTo <> 0 THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_intUserAssignedTo WHERE int_TicketID = p_intTicketId;
  END IF;
  CALL core_RecordEvent(v_Type, p_intTicketId, p_intAttendantID, NULL, p_intStageId, p_intStageId, p_intReasonId,
    COALESCE(NULLIF(p_pstrStatus, ''), 'Notes added'), p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID,
    p_strNotes, v_EventID);
  SELECT CAST(v_EventID AS CHAR);
END //

-- A phone call or visit about any object (source type). 001: moved or cancelled; 002: no longer permitted
-- (a finish stage). Returns the event id.
CREATE PROCEDURE GTKT_SP_RecordPhoneCallVisitGeneric(p_intTicketID INT, p_intAttendantID INT, p_intStageID INT,
  p_intReasonID INT, p_strNotes TEXT, p_strCallerVisitorName VARCHAR(100), p_strPhoneCallorVisit VARCHAR(15),
  p_strAddress VARCHAR(120), p_bitbehaviorNormal BOOLEAN, p_bitbehaviorAgitated BOOLEAN, p_bitbehaviorDisrespectful BOOLEAN,
  p_bitbehaviorRacist BOOLEAN, p_bitbehaviorAbusive BOOLEAN, p_bitbehaviorThreatening BOOLEAN, p_bitbehaviorViolent BOOLEAN,
  p_intUserAssignedTo INT, p_intSourceType INT, p_bitPayment BOOLEAN, p_pstrDescCol VARCHAR(1000), p_pintEventDescID INT,
  p_pintEventTypeID INT, p_intOperationID INT, p_pstrStatus VARCHAR(200), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Type VARCHAR(50) DEFAULT ev_ObjectType(p_intSourceType);
  CALL ev_CheckObject(v_Type, p_intTicketID, p_intStageID, '001', '001', '002');
  IF v_Type = 'Ticket' AND p_intUserAssignedTo IS NOT NULL THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_intUserAssignedTo WHERE int_TicketID = p_intTicketID;
  END IF;
  CALL core_RecordEvent(v_Type, p_intTicketID, p_intAttendantID, NULL, p_intStageID, p_intStageID, p_intReasonID,
    COALESCE(NULLIF(p_pstrStatus, ''), CONCAT(COALESCE(p_strPhoneCallorVisit, 'Contact'), ' recorded')), p_pstrDescCol,
    p_pintEventTypeID, p_pintEventDescID, p_intOperationID, p_strNotes, v_EventID);
  INSERT INTO tbl_PhoneCallVisit (nv_ObjectType, int_ObjectID, int_EventID, nv_CallerVisitorName, nv_PhoneCallOrVisit, nv_Address,
    bit_Normal, bit_Agitated, bit_Disrespectful, bit_Racist, bit_Abusive, bit_Threatening, bit_Violent)
  VALUES (v_Type, p_intTicketID, v_EventID, p_strCallerVisitorName, p_strPhoneCallorVisit, p_strAddress,
    COALESCE(p_bitbehaviorNormal, 0), COALESCE(p_bitbehaviorAgitated, 0), COALESCE(p_bitbehaviorDisrespectful, 0),
    COALESCE(p_bitbehaviorRacist, 0), COALESCE(p_bitbehaviorAbusive, 0), COALESCE(p_bitbehaviorThreatening, 0),
    COALESCE(p_bitbehaviorViolent, 0));
  SELECT CAST(v_EventID AS CHAR);
END //

-- The witness rules: 002 moved or cancelled, 001 paid (nothing left to pay on a charge), and for adding, 003
-- when no hearing date is set.
CREATE PROCEDURE ev_CheckWitnessAction(p_TicketID BIGINT, p_StageID INT, p_NeedHearing BOOLEAN)
BEGIN
  CALL ev_CheckObject('Ticket', p_TicketID, p_StageID, '002', '002', NULL);
  IF EXISTS (SELECT 1 FROM tbl_Ticket WHERE int_TicketID = p_TicketID AND mon_Amount > 0 AND mon_Balance <= 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  IF p_NeedHearing AND EXISTS (SELECT 1 FROM tbl_Ticket WHERE int_TicketID = p_TicketID AND dt_HearingDate IS NULL) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
END //

-- Adds a witness to a ticket; returns the witness id.
CREATE PROCEDURE GTKT_SP_AddWitness(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT, p_nvWitnessName VARCHAR(100),
  p_nvWitnessAddress VARCHAR(300), p_bitStatementReq BOOLEAN, p_bitPresenceReq BOOLEAN, p_dtEventDateTime DATETIME,
  p_strNotes TEXT, p_intReasonID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL ev_CheckWitnessAction(p_intTicketID, p_intStageID, TRUE);
  CALL core_RecordEvent('Ticket', p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_intStageID, p_intStageID, p_intReasonID,
    'Witness added', p_nvWitnessName, NULL, NULL, NULL, p_strNotes, v_EventID);
  INSERT INTO tbl_TicketWitness (int_TicketID, nv_WitnessName, nv_WitnessAddress, bit_StatementReq, bit_PresenceReq, int_EventID)
  VALUES (p_intTicketID, p_nvWitnessName, p_nvWitnessAddress, COALESCE(p_bitStatementReq, 0), COALESCE(p_bitPresenceReq, 0), v_EventID);
  SELECT CAST(LAST_INSERT_ID() AS CHAR);
END //

-- Removes a witness of a ticket, or all its witnesses when none is named; returns the event id.
CREATE PROCEDURE GTKT_SP_RemoveWitness(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT, p_intWitnessID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL ev_CheckWitnessAction(p_intTicketID, p_intStageID, FALSE);
  CALL core_RecordEvent('Ticket', p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_intStageID, p_intStageID, p_intReasonID,
    'Witness removed', NULL, NULL, NULL, NULL, p_strNotes, v_EventID);
  UPDATE tbl_TicketWitness SET bit_Removed = 1, int_RemovedEventID = v_EventID
  WHERE int_TicketID = p_intTicketID AND NOT bit_Removed AND (p_intWitnessID IS NULL OR int_WitnessID = p_intWitnessID);
  SELECT CAST(v_EventID AS CHAR);
END //

-- Records an event on any object (source type); an object id that names no ticket or permit gives 001.
-- Returns the event id.
CREATE PROCEDURE GTKT_SP_GenerateEvent(p_intAttendantID INT, p_intObjectID INT, p_intOrganisation INT, p_nvFormName VARCHAR(200),
  p_nvOperation VARCHAR(200), p_nvStatus VARCHAR(200), p_nvDescCol VARCHAR(1000), p_monAmount DECIMAL(19,4),
  p_monBalance DECIMAL(19,4), p_bitPayment BOOLEAN, p_intEventDesc INT, p_intEventType INT, p_intReasonID INT,
  p_strNotes TEXT, p_intSourceType INT, p_intBatchID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Type VARCHAR(50) DEFAULT ev_ObjectType(p_intSourceType);
  IF p_intObjectID IS NOT NULL AND NOT EXISTS (
       SELECT 1 FROM tbl_Ticket WHERE v_Type = 'Ticket' AND int_TicketID = p_intObjectID
       UNION ALL SELECT 1 FROM tbl_Permit WHERE v_Type = 'Permit' AND int_PermitID = p_intObjectID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  CALL core_RecordEvent(v_Type, COALESCE(p_intObjectID, 0), p_intAttendantID, NULL, NULL, NULL, p_intReasonID,
    COALESCE(p_nvStatus, p_nvOperation), p_nvDescCol, p_intEventType, p_intEventDesc, NULL, p_strNotes, v_EventID);
  UPDATE tbl_Event SET int_OrganisationID = p_intOrganisation, nv_FormName = p_nvFormName, mon_Amount = p_monAmount,
    mon_Balance = p_monBalance, bit_Payment = COALESCE(p_bitPayment, 0), int_BatchID = p_intBatchID
  WHERE int_EventID = v_EventID;
  SELECT CAST(v_EventID AS CHAR);
END //

-- Undoes a stage change: the object goes back to the stage the event moved it from.
CREATE PROCEDURE ev_UndoStageChange(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_EventID BIGINT, p_AttendantID INT,
  p_Notes TEXT, p_ReasonID INT)
BEGIN
  DECLARE v_From INT;
  DECLARE v_To INT;
  DECLARE v_NewEventID BIGINT;
  SELECT int_FromStageID, int_ToStageID INTO v_From, v_To FROM tbl_Event WHERE int_EventID = p_EventID;
  IF v_From IS NOT NULL AND v_From <> v_To THEN
    IF p_ObjectType = 'Permit' THEN
      UPDATE tbl_Permit SET int_StageID = v_From, int_PreviousStageID = v_To WHERE int_PermitID = p_ObjectID;
    ELSE
      UPDATE tbl_Ticket SET int_StageID = v_From, int_PreviousStageID = v_To WHERE int_TicketID = p_ObjectID;
    END IF;
  END IF;
  UPDATE tbl_Event SET bit_Undone = 1 WHERE int_EventID = p_EventID;
  CALL core_RecordEvent(p_ObjectType, p_ObjectID, p_AttendantID, NULL, v_To, COALESCE(v_From, v_To), p_ReasonID,
    'Last action undone', CONCAT('Undo of event ', p_EventID), NULL, NULL, NULL, p_Notes, v_NewEventID);
END //

-- Undoes an object's last action (the event p_int_UndoRecordID) through the procedure tbl_UndoAction names for
-- its operation. 003: no such event of the object; 001: the object is cancelled or has moved on since;
-- 002: no undo procedure configured. Returns the undo event's id.
CREATE PROCEDURE GTKT_SP_UndoLastAction(p_int_SourceTypeId INT, p_int_ObjectId INT, p_int_UndoRecordID INT,
  p_int_AttendantID INT, p_nv_Notes VARCHAR(4000), p_intReasonID INT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_Type VARCHAR(50) DEFAULT ev_ObjectType(p_int_SourceTypeId);
  DECLARE v_Operation INT;
  DECLARE v_Procedure VARCHAR(128);
  IF NOT EXISTS (SELECT 1 FROM tbl_Event WHERE int_EventID = p_int_UndoRecordID AND nv_ObjectType = v_Type
                 AND int_ObjectID = p_int_ObjectId AND NOT bit_Undone) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  IF ev_LiveStage(v_Type, p_int_ObjectId) IS NULL OR EXISTS (SELECT 1 FROM tbl_Event WHERE nv_ObjectType = v_Type
       AND int_ObjectID = p_int_ObjectId AND int_EventID > p_int_UndoRecordID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  SELECT int_OperationID INTO v_Operation FROM tbl_Event WHERE int_EventID = p_int_UndoRecordID;
  SELECT nv_UndoProcedure INTO v_Procedure FROM tbl_UndoAction WHERE int_OperationID = v_Operation;
  IF v_Procedure IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  SET @ev_sql = CONCAT('CALL `', v_Procedure, '`(?, ?, ?, ?, ?, ?)');
  PREPARE ev_stmt FROM @ev_sql;
  EXECUTE ev_stmt USING v_Type, p_int_ObjectId, p_int_UndoRecordID, p_int_AttendantID, p_nv_Notes, p_intReasonID;
  DEALLOCATE PREPARE ev_stmt;
  SELECT CAST(MAX(int_EventID) AS CHAR) FROM tbl_Event WHERE nv_ObjectType = v_Type AND int_ObjectID = p_int_ObjectId;
END //

-- Configurable mark: 001 moved or cancelled, 002|text at a finish stage or for a field the ticket does not
-- have, 100 next stage not allowed. Sets the date column (calendar shown) and field 1 (field shown) the
-- request names, the assignee, and moves the ticket when bitSaveStageID. Returns the event id.
CREATE PROCEDURE GTKT_SP_ConfigurableMark(p_intAttendantID INT, p_int_TicketID BIGINT, p_intUserAssignedTo INT,
  p_intStageId INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonId INT, p_nvStatus VARCHAR(200),
  p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT, p_intNextStageID INT, p_bitSaveStageID BOOLEAN,
  p_nvUpdateDateColumn VARCHAR(64), p_dtUpdateDateColumnValue DATETIME, p_nvOperation VARCHAR(100), p_intOperationID INT,
  p_nv_MessageID VARCHAR(100), p_nv_LocaleID VARCHAR(20), p_bitPayment BOOLEAN, p_bitCalendarVisible BOOLEAN,
  p_bitField1Visible BOOLEAN, p_nvUpdateField1Column VARCHAR(64), p_nvField1ColumnValue VARCHAR(100))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Next INT DEFAULT IF(p_bitSaveStageID, p_intNextStageID, NULL);
  DECLARE v_SetDate BOOLEAN DEFAULT p_bitCalendarVisible AND COALESCE(p_nvUpdateDateColumn, '') <> '';
  DECLARE v_SetField BOOLEAN DEFAULT p_bitField1Visible AND COALESCE(p_nvUpdateField1Column, '') <> '';
  CALL core_CheckStage('Ticket', p_int_TicketID, p_intStageId);
  CALL ev_CheckNotFinished(p_intStageId);
  IF (v_SetDate AND NOT ev_IsTicketField(p_nvUpdateDateColumn)) OR (v_SetField AND NOT ev_IsTicketField(p_nvUpdateField1Column)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002|This ticket has no such field to update.';
  END IF;
  CALL core_Action('Ticket', p_int_TicketID, p_intStageId, v_Next, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonId, p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID, v_EventID);
  IF v_SetDate THEN
    CALL ev_SetTicketField(p_int_TicketID, p_nvUpdateDateColumn, p_dtUpdateDateColumnValue, '002|This ticket has no such field to update.');
  END IF;
  IF v_SetField THEN
    CALL ev_SetTicketField(p_int_TicketID, p_nvUpdateField1Column, p_nvField1ColumnValue, '002|This ticket has no such field to update.');
  END IF;
  IF p_intUserAssignedTo IS NOT NULL THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_intUserAssignedTo WHERE int_TicketID = p_int_TicketID;
  END IF;
  SELECT CAST(v_EventID AS CHAR);
END //

-- Configurable assign: 001 moved or cancelled, 100 next stage not allowed, 110 an id column the ticket does
-- not have or no value for it. Clears the current assignment when asked, sets the id column the request
-- names, and moves the ticket when bitSaveStageID. Returns the event id.
CREATE PROCEDURE GTKT_SP_ConfigurableAssign(p_intAttendantID INT, p_int_TicketID BIGINT, p_intStageId INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonId INT, p_nvStatus VARCHAR(200), p_intEventTypeID INT,
  p_intEventDescID INT, p_intNextStageID INT, p_bitSaveStageID BOOLEAN, p_nvUpdateIDColumn VARCHAR(100),
  p_intUpdateIDColumnValue INT, p_nvOperation VARCHAR(100), p_intOperationID INT, p_nv_MessageID VARCHAR(100),
  p_nv_LocaleID VARCHAR(10), p_bitPayment BOOLEAN, p_bitResetCurrentAssignment BOOLEAN, p_UpdateEventXML VARCHAR(200),
  p_nvDesc VARCHAR(1000))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Next INT DEFAULT IF(p_bitSaveStageID, p_intNextStageID, NULL);
  DECLARE v_SetID BOOLEAN DEFAULT COALESCE(p_nvUpdateIDColumn, '') <> '';
  CALL core_CheckStage('Ticket', p_int_TicketID, p_intStageId);
  IF v_SetID AND (p_intUpdateIDColumnValue IS NULL OR NOT ev_IsTicketField(p_nvUpdateIDColumn)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '110';
  END IF;
  CALL core_Action('Ticket', p_int_TicketID, p_intStageId, v_Next, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonId, p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID, v_EventID);
  IF p_bitResetCurrentAssignment THEN
    UPDATE tbl_Ticket SET int_AssignedTo = NULL WHERE int_TicketID = p_int_TicketID;
  END IF;
  IF v_SetID THEN
    CALL ev_SetTicketField(p_int_TicketID, p_nvUpdateIDColumn, p_intUpdateIDColumnValue, '110');
  END IF;
  SELECT CAST(v_EventID AS CHAR);
END //

-- Configurable clamp/removal: 001 moved or cancelled, 002|text at a finish stage, 100 next stage not
-- allowed. Sets the ticket's clamp/removal stage, enforcement vehicle, text and pound, the assignee, and
-- moves the ticket when bitSaveStageID. Returns the event id.
CREATE PROCEDURE GTKT_SP_ConfigurableClampRem(p_intAttendantID INT, p_int_TicketID BIGINT, p_intUserAssignedTo INT,
  p_intStageId INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonId INT, p_nvStatus VARCHAR(200),
  p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT, p_intNextStageID INT, p_bitSaveStageID BOOLEAN,
  p_bitPayment BOOLEAN, p_intOperationID INT, p_nv_LocaleID VARCHAR(20), p_nvOperation VARCHAR(100),
  p_intNextClampRemStage INT, p_nvEnforcementVehicleValue VARCHAR(100), p_nvTextFieldValue VARCHAR(100),
  p_nvPoundValue VARCHAR(100))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_CheckStage('Ticket', p_int_TicketID, p_intStageId);
  CALL ev_CheckNotFinished(p_intStageId);
  CALL core_Action('Ticket', p_int_TicketID, p_intStageId, IF(p_bitSaveStageID, p_intNextStageID, NULL), p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID,
    v_EventID);
  UPDATE tbl_Ticket SET int_ClampRemStageID = COALESCE(NULLIF(p_intNextClampRemStage, 0), int_ClampRemStageID),
    nv_EnforcementVehicle = COALESCE(NULLIF(p_nvEnforcementVehicleValue, ''), nv_EnforcementVehicle),
    nv_ClampRemText = COALESCE(NULLIF(p_nvTextFieldValue, ''), nv_ClampRemText),
    nv_Pound = COALESCE(NULLIF(p_nvPoundValue, ''), nv_Pound),
    int_AssignedTo = COALESCE(p_intUserAssignedTo, int_AssignedTo)
  WHERE int_TicketID = p_int_TicketID;
  SELECT CAST(v_EventID AS CHAR);
END //

-- Configurable case: 001 moved or cancelled, 002|text at a finish stage or for a case number in use,
-- 100 next stage not allowed. Adds the case to the ticket and moves it when bitSaveStageID. Returns the event id.
CREATE PROCEDURE GTKT_SP_ConfigurableCase(p_intAttendantID INT, p_int_TicketID BIGINT, p_intUserAssignedTo INT,
  p_intStageId INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonId INT, p_nvStatus VARCHAR(200),
  p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT, p_intNextStageID INT, p_bitSaveStageID BOOLEAN,
  p_intOperationID INT, p_bitPayment BOOLEAN, p_nv_LocaleID VARCHAR(10), p_nvCaseNumber VARCHAR(50), p_dtCaseDate DATETIME,
  p_intCaseTypeID INT, p_intContactID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_CheckStage('Ticket', p_int_TicketID, p_intStageId);
  CALL ev_CheckNotFinished(p_intStageId);
  IF COALESCE(p_nvCaseNumber, '') <> '' AND EXISTS (SELECT 1 FROM tbl_TicketCase WHERE nv_CaseNumber = p_nvCaseNumber) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002|This case number is already in use.';
  END IF;
  CALL core_Action('Ticket', p_int_TicketID, p_intStageId, IF(p_bitSaveStageID, p_intNextStageID, NULL), p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID,
    v_EventID);
  INSERT INTO tbl_TicketCase (int_TicketID, nv_CaseNumber, dt_CaseDate, int_CaseTypeID, int_ContactID, int_EventID)
  VALUES (p_int_TicketID, NULLIF(p_nvCaseNumber, ''), p_dtCaseDate, p_intCaseTypeID, p_intContactID, v_EventID);
  IF p_intUserAssignedTo IS NOT NULL THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_intUserAssignedTo WHERE int_TicketID = p_int_TicketID;
  END IF;
  SELECT CAST(v_EventID AS CHAR);
END //

-- Before a case is added by operation 701 (an appeal): the object's live events of that operation; any row
-- means one was added already.
CREATE PROCEDURE GTKT_SP_ValidateEventDetails(p_intObjectId INT, p_intSourceTypeID INT, p_nvOperation VARCHAR(100))
BEGIN
  SELECT int_EventID, int_EventDescID, int_EventTypeID, dt_EventDateTime, nv_Status FROM tbl_Event
  WHERE p_nvOperation = 'getEventDetailsByEventDescID' AND nv_ObjectType = ev_ObjectType(p_intSourceTypeID)
    AND int_ObjectID = p_intObjectId AND int_OperationID = 701 AND NOT bit_Undone;
END //

-- A procedure a ConfigurableAction request names, taking its 12 fixed parameters: records the action on the
-- ticket (001 when it is not at the stage sent, or cancelled); a parameter pair of type 'NextStageID' moves
-- the ticket there (100 when not allowed); the case number and parameter pairs go into the event's
-- description. Returns the event id.
CREATE PROCEDURE GTKT_SP_ConfigurableActionRecord(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvLocaleID VARCHAR(10), p_nvCaseNumber VARCHAR(100),
  p_nvParam1Type VARCHAR(100), p_nvParam1Value VARCHAR(400), p_nvParam2Type VARCHAR(100), p_nvParam2Value VARCHAR(400))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Next INT DEFAULT CASE 'NextStageID' WHEN p_nvParam1Type THEN p_nvParam1Value WHEN p_nvParam2Type THEN p_nvParam2Value END;
  CALL core_Action('Ticket', p_intTicketID, p_intStageID, v_Next, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID,
    'Configurable action', CONCAT_WS('; ', IF(COALESCE(p_nvCaseNumber, '') = '', NULL, CONCAT('Case ', p_nvCaseNumber)),
      IF(COALESCE(p_nvParam1Type, '') = '', NULL, CONCAT(p_nvParam1Type, '=', COALESCE(p_nvParam1Value, ''))),
      IF(COALESCE(p_nvParam2Type, '') = '', NULL, CONCAT(p_nvParam2Type, '=', COALESCE(p_nvParam2Value, '')))),
    NULL, NULL, NULL, v_EventID);
  SELECT CAST(v_EventID AS CHAR);
END //

-- A field update BO_ConfigurableBulk runs for a request's ParamBlock: sets the ticket column that
-- strFieldType names to strFieldValue (001 when the ticket has no such field).
CREATE PROCEDURE GTKT_SP_UpdateTicketField(p_intObjectID INT, p_strFieldType VARCHAR(64), p_strFieldValue VARCHAR(100))
BEGIN
  CALL ev_SetTicketField(p_intObjectID, p_strFieldType, p_strFieldValue, '001');
END //

DELIMITER ;
