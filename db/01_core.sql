-- The council database's core: organisations, users and groups, settings, stages and the next stages
-- allowed between them, tickets, permits, events and notes, reasons; and the shared steps of every action procedure
-- (check the object's current stage, check the next stage is allowed, move it, record the event).
-- Each area's own tables, seed rows and procedures follow in the later db/ files.
USE torriza_council;

CREATE TABLE tbl_Organisation (
  int_OrganisationID INT AUTO_INCREMENT PRIMARY KEY,
  nv_OrganisationName VARCHAR(200) NOT NULL
);

CREATE TABLE tbl_Group (
  int_GroupID INT AUTO_INCREMENT PRIMARY KEY,
  nv_GroupName VARCHAR(2000) NOT NULL,
  int_PasswordPolicy INT,
  bit_EnableValues BIT,
  nt_Operations TEXT,
  nt_Menus TEXT,
  nv_LocalizationNames TEXT,
  dt_Modified DATETIME,
  int_ModifiedBy INT
);

CREATE TABLE tbl_Attendant (
  int_AttendantID INT AUTO_INCREMENT PRIMARY KEY,
  nv_OrganisationIDs VARCHAR(400),
  int_GroupID INT,
  nv_AttendantName VARCHAR(200) NOT NULL,
  nv_AttendantAddress VARCHAR(400),
  nv_LoginPrintID VARCHAR(100),
  nv_PhoneNumberForDocuments VARCHAR(100),
  nv_EmailAddress VARCHAR(200),
  nv_PasswordHash VARCHAR(200),
  nv_SecurityMechanism VARCHAR(100),
  bit_ActiveOnStreet BIT NOT NULL DEFAULT 0,
  bit_Active BIT NOT NULL DEFAULT 1,
  bit_Admin BIT NOT NULL DEFAULT 0,
  nv_LocaleID VARCHAR(10),
  nv_LocalizationNames TEXT,
  dt_PasswordChanged DATETIME,
  bit_ForgetPassword BIT NOT NULL DEFAULT 0,
  int_ModifiedBy INT
);

-- nv_ObjectType: 'Ticket', 'Permit', ... ; a finish stage takes no further action.
CREATE TABLE tbl_Stage (
  int_StageID INT PRIMARY KEY,
  nv_StageName VARCHAR(200) NOT NULL,
  nv_ObjectType VARCHAR(50) NOT NULL DEFAULT 'Ticket',
  bit_FinishState BIT NOT NULL DEFAULT 0
);

CREATE TABLE tbl_NextStage (
  int_StageID INT NOT NULL,
  int_NextStageID INT NOT NULL,
  PRIMARY KEY (int_StageID, int_NextStageID)
);

CREATE TABLE tbl_Reason (
  int_ReasonID INT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT,
  nv_ActionName VARCHAR(200),
  nv_Reason VARCHAR(400) NOT NULL
);

CREATE TABLE tbl_Ticket (
  int_TicketID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_PCNNumber VARCHAR(50),
  int_OrganisationID INT,
  int_AttendantID INT,
  int_StageID INT NOT NULL,
  int_PreviousStageID INT,
  nv_VRM VARCHAR(20),
  dt_Issued DATETIME,
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Balance DECIMAL(19,4) NOT NULL DEFAULT 0,
  bit_Cancelled BIT NOT NULL DEFAULT 0,
  bit_OnHold BIT NOT NULL DEFAULT 0,
  int_AssignedTo INT
);

CREATE TABLE tbl_Permit (
  int_PermitID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_PermitNumber VARCHAR(50),
  int_OrganisationID INT,
  int_PermitTypeID INT,
  int_StageID INT NOT NULL,
  int_PreviousStageID INT,
  nv_VRM VARCHAR(20),
  dt_Start DATETIME,
  dt_End DATETIME,
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Balance DECIMAL(19,4) NOT NULL DEFAULT 0,
  bit_Cancelled BIT NOT NULL DEFAULT 0
);

-- Every action on an object (ticket, permit, card, ...) leaves an event; its notes go to tbl_Notes.
CREATE TABLE tbl_Event (
  int_EventID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_AttendantID INT,
  dt_EventDateTime DATETIME,
  int_FromStageID INT,
  int_ToStageID INT,
  int_ReasonID INT,
  nv_Status VARCHAR(200),
  nv_Desc VARCHAR(1000),
  int_EventTypeID INT,
  int_EventDescID INT,
  int_OperationID INT,
  bit_Success BIT NOT NULL DEFAULT 0,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE tbl_Notes (
  int_NoteID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_EventID BIGINT,
  int_AttendantID INT,
  nt_Notes TEXT NOT NULL,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

-- One row of settings for each organisation, read by GTKT_SP_Configuration.
CREATE TABLE tbl_Configuration (
  int_OrganisationID INT PRIMARY KEY,
  int_DaysAfterExpiry INT, int_ServerTimeTolerance INT, int_DaysToExpiry INT, int_WebUserID INT,
  nv_LocalizationValue VARCHAR(50), int_SearchDays INT, int_AssignmentDays INT, nv_WeekendDays VARCHAR(20),
  int_SiteID INT, int_DaysFromTo INT, int_RecordThreshold INT, nt_MailMergeXML TEXT,
  int_KioskUserID INT, int_KioskPaymentType INT, int_ADPPaymentType INT, int_ADPUserID INT, int_WebPaymentType INT,
  bit_PermitManualGen BIT NOT NULL DEFAULT 0, bit_PermitNumberAutoGenerate BIT NOT NULL DEFAULT 1,
  nv_PermitPrefix VARCHAR(20), nv_PermitNumPattern VARCHAR(50), nv_PermitNumber VARCHAR(50), nv_PermitNumStartsFrom VARCHAR(50),
  nv_FinePrefix VARCHAR(20), nv_FineNumPattern VARCHAR(50), nv_FineNumber VARCHAR(50), nv_FineNumStartsFrom VARCHAR(50)
);

INSERT INTO tbl_Organisation (int_OrganisationID, nv_OrganisationName) VALUES (1, 'Test Council');
INSERT INTO tbl_Group (int_GroupID, nv_GroupName, int_PasswordPolicy) VALUES (1, 'Administrators', 0);
INSERT INTO tbl_Attendant (int_AttendantID, nv_OrganisationIDs, int_GroupID, nv_AttendantName, nv_LoginPrintID, bit_Admin)
  VALUES (1, '1', 1, 'Administrator', 'admin', 1);

INSERT INTO tbl_Configuration (int_OrganisationID, int_DaysAfterExpiry, int_ServerTimeTolerance, int_DaysToExpiry, int_WebUserID,
  nv_LocalizationValue, int_SearchDays, int_AssignmentDays, nv_WeekendDays, int_SiteID, int_DaysFromTo, int_RecordThreshold,
  int_KioskUserID, int_KioskPaymentType, int_ADPPaymentType, int_ADPUserID, int_WebPaymentType,
  nv_PermitPrefix, nv_PermitNumPattern, nv_FinePrefix, nv_FineNumPattern)
  VALUES (1, 30, 5, 30, 1, 'en-GB', 30, 14, '6,0', 1, 30, 500, 1, 1, 1, 1, 1, 'PE', 'FF9999', 'TC', 'FF99999999');

DELIMITER //

-- 001: the object is not at the stage the caller saw (moved or cancelled by another user).
CREATE PROCEDURE core_CheckStage(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_StageID INT)
BEGIN
  DECLARE v_Stage INT;
  IF p_ObjectType = 'Ticket' THEN
    SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_ObjectID;
  ELSEIF p_ObjectType = 'Permit' THEN
    SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Permit WHERE int_PermitID = p_ObjectID;
  END IF;
  IF v_Stage IS NULL OR v_Stage <> p_StageID THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
END //

-- 100: the next stage is not in the list of stages allowed after the current one.
CREATE PROCEDURE core_CheckNextStage(p_StageID INT, p_NextStageID INT)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = p_StageID AND int_NextStageID = p_NextStageID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '100';
  END IF;
END //

-- Records an event on an object, with its notes when there are any; p_EventID returns the new event.
CREATE PROCEDURE core_RecordEvent(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_AttendantID INT, p_EventDateTime DATETIME,
  p_FromStageID INT, p_ToStageID INT, p_ReasonID INT, p_Status VARCHAR(200), p_Desc VARCHAR(1000),
  p_EventTypeID INT, p_EventDescID INT, p_OperationID INT, p_Notes TEXT, OUT p_EventID BIGINT)
BEGIN
  INSERT INTO tbl_Event (nv_ObjectType, int_ObjectID, int_AttendantID, dt_EventDateTime, int_FromStageID, int_ToStageID,
    int_ReasonID, nv_Status, nv_Desc, int_EventTypeID, int_EventDescID, int_OperationID)
  VALUES (p_ObjectType, p_ObjectID, p_AttendantID, COALESCE(p_EventDateTime, NOW()), p_FromStageID, p_ToStageID,
    NULLIF(p_ReasonID, 0), p_Status, p_Desc, p_EventTypeID, p_EventDescID, p_OperationID);
  SET p_EventID = LAST_INSERT_ID();
  IF p_Notes IS NOT NULL AND p_Notes <> '' THEN
    INSERT INTO tbl_Notes (nv_ObjectType, int_ObjectID, int_EventID, int_AttendantID, nt_Notes)
    VALUES (p_ObjectType, p_ObjectID, p_EventID, p_AttendantID, p_Notes);
  END IF;
END //

-- The shared action on a ticket or permit (p_ObjectType 'Ticket' or 'Permit'): it must be at p_StageID
-- (else 001); with a next stage, that stage must be allowed (else 100) and the object moves there; the
-- event is recorded and returned in p_EventID.
CREATE PROCEDURE core_Action(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_StageID INT, p_NextStageID INT, p_AttendantID INT,
  p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_Status VARCHAR(200), p_Desc VARCHAR(1000),
  p_EventTypeID INT, p_EventDescID INT, p_OperationID INT, OUT p_EventID BIGINT)
BEGIN
  CALL core_CheckStage(p_ObjectType, p_ObjectID, p_StageID);
  IF p_NextStageID IS NOT NULL AND p_NextStageID <> 0 AND p_NextStageID <> p_StageID THEN
    CALL core_CheckNextStage(p_StageID, p_NextStageID);
    IF p_ObjectType = 'Ticket' THEN
      UPDATE tbl_Ticket SET int_PreviousStageID = int_StageID, int_StageID = p_NextStageID WHERE int_TicketID = p_ObjectID;
    ELSE
      UPDATE tbl_Permit SET int_PreviousStageID = int_StageID, int_StageID = p_NextStageID WHERE int_PermitID = p_ObjectID;
    END IF;
  END IF;
  CALL core_RecordEvent(p_ObjectType, p_ObjectID, p_AttendantID, p_EventDateTime, p_StageID,
    IF(p_NextStageID IS NULL OR p_NextStageID = 0, p_StageID, p_NextStageID), p_ReasonID, p_Status, p_Desc,
    p_EventTypeID, p_EventDescID, p_OperationID, p_Notes, p_EventID);
END //

-- Settings by operation: of the organisation, or of the first organisation of the attendant.
CREATE PROCEDURE GTKT_SP_Configuration(p_nvOperation VARCHAR(100), p_intOrganisationId INT, p_intAttendantId INT)
BEGIN
  DECLARE v_Org INT DEFAULT p_intOrganisationId;
  IF p_intAttendantId IS NOT NULL THEN
    SELECT CAST(SUBSTRING_INDEX(nv_OrganisationIDs, ',', 1) AS INT) INTO v_Org FROM tbl_Attendant WHERE int_AttendantID = p_intAttendantId;
  END IF;
  CASE p_nvOperation
    WHEN 'getManualGenPrefixPatternByOrgId' THEN
      SELECT bit_PermitManualGen, nv_PermitPrefix, nv_PermitNumPattern FROM tbl_Configuration WHERE int_OrganisationID = v_Org;
    WHEN 'getPatternPrefixByAttendentId' THEN
      SELECT nv_PermitPrefix, nv_PermitNumPattern FROM tbl_Configuration WHERE int_OrganisationID = v_Org;
    WHEN 'getAutoGenerateFineDetails' THEN
      SELECT nv_FineNumPattern, nv_FineNumber, nv_FinePrefix, nv_FineNumStartsFrom FROM tbl_Configuration WHERE int_OrganisationID = v_Org;
    WHEN 'getAutoGeneratePermitDetails' THEN
      SELECT nv_PermitNumPattern, nv_PermitNumber, nv_PermitPrefix, nv_PermitNumStartsFrom FROM tbl_Configuration WHERE int_OrganisationID = v_Org;
    WHEN 'getLocalizationValueByOrgId' THEN
      SELECT nv_LocalizationValue FROM tbl_Configuration WHERE int_OrganisationID = v_Org;
    WHEN 'getWeekendDaysByOrgId' THEN
      SELECT nv_WeekendDays FROM tbl_Configuration WHERE int_OrganisationID = v_Org;
    WHEN 'getMailMergeXMLByAttendentId' THEN
      SELECT nt_MailMergeXML FROM tbl_Configuration WHERE int_OrganisationID = v_Org;
    ELSE
      SELECT CASE p_nvOperation
        WHEN 'getDaysAfterExpiryByOrgId' THEN int_DaysAfterExpiry WHEN 'getServerTimeToleranceByOrgId' THEN int_ServerTimeTolerance
        WHEN 'getDaysToExpiryByOrgId' THEN int_DaysToExpiry WHEN 'getWebUserIDByOrgId' THEN int_WebUserID
        WHEN 'getSearchDaysByOrgId' THEN int_SearchDays WHEN 'getAssignmentDaysByOrgId' THEN int_AssignmentDays
        WHEN 'getSiteIDByAttendantID' THEN int_SiteID WHEN 'getDaysFromToByAttendantId' THEN int_DaysFromTo
        WHEN 'getRecordThresholdByAttendantId' THEN int_RecordThreshold
        WHEN 'isPermitNumberAutoGenerate' THEN bit_PermitNumberAutoGenerate = 1 WHEN 'getKioskUserIDByOrgId' THEN int_KioskUserID
        WHEN 'getKioskPaymentTypeByOrgId' THEN int_KioskPaymentType WHEN 'getADPPaymentTypeByOrgId' THEN int_ADPPaymentType
        WHEN 'getADPUserIDByOrgId' THEN int_ADPUserID WHEN 'getWebPaymentTypeByOrgId' THEN int_WebPaymentType
      END FROM tbl_Configuration WHERE int_OrganisationID = v_Org;
  END CASE;
END //

DELIMITER ;
