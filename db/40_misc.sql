-- TMA 2004 ticket actions (owner address, keeper enquiry, re-issue, return to NTO, debt, warrant, bailiff),
-- vehicle removal and the pound, handheld queries and ticket ranges, map beats and messages, report events,
-- PCN statistics and the parking-machine payment feed.
USE torriza_council;

-- Ticket stages 400..419 (TMA 2004 enforcement) and removal stages 420..439 (object type 'Removal': the
-- stage of a ticket's vehicle removal, kept in tbl_Ticket.int_ClampRemStageID beside the ticket's own stage).
INSERT INTO tbl_Stage (int_StageID, nv_StageName, nv_ObjectType, bit_FinishState) VALUES
  (400, 'NTO served (TMA 2004)', 'Ticket', 0), (401, 'Keeper enquiry with licensing authority (TMA 2004)', 'Ticket', 0),
  (402, 'Keeper details received (TMA 2004)', 'Ticket', 0), (403, 'PCN re-issued (TMA 2004)', 'Ticket', 0),
  (404, 'Charge certificate served (TMA 2004)', 'Ticket', 0), (405, 'Debt registered (TMA 2004)', 'Ticket', 0),
  (406, 'Warrant issued (TMA 2004)', 'Ticket', 0), (407, 'Bailiff instruction ready (TMA 2004)', 'Ticket', 0),
  (408, 'PCN not served (TMA 2004)', 'Ticket', 0), (409, 'Written off (TMA 2004)', 'Ticket', 1),
  (420, 'Marked for removal', 'Removal', 0), (421, 'Removed, en route to pound', 'Removal', 0),
  (422, 'Received at pound', 'Removal', 0), (423, 'Accepted at pound', 'Removal', 0),
  (424, 'Released from pound', 'Removal', 1), (425, 'Disposed of', 'Removal', 1),
  (426, 'Removal cancelled', 'Removal', 1), (427, 'Moved to another location', 'Removal', 0);

INSERT INTO tbl_NextStage (int_StageID, int_NextStageID) VALUES
  (400, 401), (400, 403), (400, 404), (401, 402), (402, 400), (402, 403), (403, 400), (403, 401),
  (404, 405), (405, 406), (406, 407), (408, 401), (408, 403),
  (420, 421), (420, 426), (420, 427), (421, 422), (421, 426), (421, 427), (422, 423), (422, 425), (422, 426),
  (423, 424), (423, 425), (426, 420), (427, 420), (427, 426);

-- The bailiff instructed and the removal stage on the ticket. Owners are the ticket's contacts of category 1
-- (tbl_Contact, tkt_SetAddress) and its vehicle is in nv_Make, nv_Model, nv_Colour (db/10_tickets.sql);
-- tickets are checked by tkt_Check (cancelled, moved, finish stage) with each caller's codes.
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS int_BailiffID INT, ADD COLUMN IF NOT EXISTS int_ClampRemStageID INT;

CREATE TABLE tbl_Pound (
  int_PoundID INT AUTO_INCREMENT PRIMARY KEY,
  nv_PoundName VARCHAR(200) NOT NULL
);
INSERT INTO tbl_Pound (int_PoundID, nv_PoundName) VALUES (1, 'Central pound'), (2, 'North pound');

-- Removal (tow) vehicles and whether their crew is logged in.
CREATE TABLE tbl_RemovalVehicle (
  int_RVID INT AUTO_INCREMENT PRIMARY KEY,
  nv_Registration VARCHAR(20) NOT NULL,
  bit_LoggedIn BIT NOT NULL DEFAULT 0,
  int_AttendantID INT,
  dt_LoggedOut DATETIME
);

-- The removal of a ticket's vehicle: its pound and bay, removal vehicle and charge.
CREATE TABLE tbl_VehicleRemoval (
  int_TicketID BIGINT PRIMARY KEY,
  int_PoundID INT,
  nv_BayNumber VARCHAR(50),
  int_RVID INT,
  nv_VSRCode VARCHAR(10),
  mon_Charge DECIMAL(19,4) NOT NULL DEFAULT 0,
  dt_PoundCharge DATETIME,
  dt_Updated DATETIME
);

-- Handheld look-ups (shared names; another area may have made them already).
CREATE TABLE IF NOT EXISTS tbl_VehiclePlateCountry (int_VehiclePlateCountryID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE tbl_VehiclePlateCountry ADD COLUMN IF NOT EXISTS nv_VehiclePlateCountry VARCHAR(200);
CREATE TABLE IF NOT EXISTS tbl_VehiclePlateCategory (int_VehiclePlateCategoryID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE tbl_VehiclePlateCategory ADD COLUMN IF NOT EXISTS nv_VehiclePlateCategory VARCHAR(200);
CREATE TABLE IF NOT EXISTS tbl_VehiclePlateType (int_VehiclePlateTypeID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE tbl_VehiclePlateType ADD COLUMN IF NOT EXISTS nv_VehiclePlateType VARCHAR(200);
CREATE TABLE IF NOT EXISTS tbl_Zone (int_ZoneID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE tbl_Zone ADD COLUMN IF NOT EXISTS nv_ZoneName VARCHAR(200);
CREATE TABLE IF NOT EXISTS tbl_Location (int_LocationID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE tbl_Location ADD COLUMN IF NOT EXISTS nv_LocationName VARCHAR(200), ADD COLUMN IF NOT EXISTS int_ZoneID INT;
INSERT INTO tbl_VehiclePlateCountry (nv_VehiclePlateCountry) VALUES ('United Kingdom');
INSERT INTO tbl_VehiclePlateCategory (nv_VehiclePlateCategory) VALUES ('Private');
INSERT INTO tbl_VehiclePlateType (nv_VehiclePlateType) VALUES ('Car');
INSERT INTO tbl_Zone (nv_ZoneName) VALUES ('Zone A');
UPDATE tbl_Location SET int_ZoneID = 1 WHERE int_LocationID = 1 AND int_ZoneID IS NULL;

-- Ticket-number ranges allocated to a handheld for an attendant.
CREATE TABLE tbl_TicketRangeAllocation (
  int_AllocationID INT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT NOT NULL,
  nv_HandheldID VARCHAR(50) NOT NULL,
  int_AttendantID INT NOT NULL,
  nv_StartNumber VARCHAR(50),
  nv_EndNumber VARCHAR(50),
  bit_Active BIT NOT NULL DEFAULT 1
);

-- Map beats (patrol areas) and their street points.
CREATE TABLE tbl_Beat (
  int_BeatID INT AUTO_INCREMENT PRIMARY KEY,
  nv_BeatGroup VARCHAR(1000),
  nv_BeatName VARCHAR(100) NOT NULL,
  UNIQUE KEY (nv_BeatGroup(200), nv_BeatName)
);
CREATE TABLE tbl_BeatPoint (
  int_BeatPointID INT AUTO_INCREMENT PRIMARY KEY,
  int_BeatID INT NOT NULL,
  nv_Street VARCHAR(100),
  fl_Latitude DOUBLE,
  fl_Longitude DOUBLE
);

-- Text messages between the office and handheld/map users; the recipients are attendants.
CREATE TABLE tbl_Message (
  int_MessageID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_Operation VARCHAR(100),
  nv_MessageText VARCHAR(1000),
  nv_Format VARCHAR(100),
  bit_Direction BIT,
  nv_MessageType VARCHAR(100),
  int_FromAttendantID INT,
  nv_SendTo VARCHAR(500),
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);
CREATE TABLE tbl_MessageRecipient (
  int_MessageID BIGINT NOT NULL,
  int_AttendantID INT NOT NULL,
  bit_Read BIT NOT NULL DEFAULT 0,
  PRIMARY KEY (int_MessageID, int_AttendantID)
);

-- Runs of the generic report.
CREATE TABLE tbl_ReportEvent (
  int_ReportEventID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_AttendantID INT,
  int_NoOfRecords INT,
  dt_FromDate DATETIME,
  dt_ToDate DATETIME,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

DELIMITER //

-- A ticket action: tkt_Check with the caller's codes, then core_Action moves the ticket to p_NextStageID when given (100 when
-- that stage is not allowed next) and records the event and notes.
CREATE PROCEDURE misc_TicketAction(p_TicketID BIGINT, p_StageID INT, p_NextStageID INT, p_CancelledCode VARCHAR(3),
  p_MovedCode VARCHAR(3), p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT,
  p_Status VARCHAR(200), p_Desc VARCHAR(1000), p_EventTypeID INT, p_EventDescID INT, OUT p_EventID BIGINT)
BEGIN
  CALL tkt_Check(p_TicketID, p_StageID, p_CancelledCode, p_MovedCode, NULL);
  CALL core_Action('Ticket', p_TicketID, p_StageID, p_NextStageID, p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID,
    p_Status, p_Desc, p_EventTypeID, p_EventDescID, NULL, p_EventID);
END //

CREATE FUNCTION misc_StageName(p_TicketID BIGINT) RETURNS VARCHAR(200) READS SQL DATA
  RETURN (SELECT s.nv_StageName FROM tbl_Ticket t JOIN tbl_Stage s ON s.int_StageID = t.int_StageID WHERE t.int_TicketID = p_TicketID) //

-- Adds a charge to the ticket (amount and balance) and to its removal, if it has one.
CREATE PROCEDURE misc_AddCharge(p_TicketID BIGINT, p_Charge DECIMAL(19,4))
BEGIN
  IF p_Charge IS NOT NULL AND p_Charge <> 0 THEN
    UPDATE tbl_Ticket SET mon_Amount = mon_Amount + p_Charge, mon_Balance = mon_Balance + p_Charge WHERE int_TicketID = p_TicketID;
    UPDATE tbl_VehicleRemoval SET mon_Charge = mon_Charge + p_Charge WHERE int_TicketID = p_TicketID;
  END IF;
END //

-- Owner address changes (all kinds): 002 cancelled, 001 moved; the ticket keeps its stage; returns its stage name.
CREATE PROCEDURE misc_ChangeOwner(p_Status VARCHAR(200), p_TicketID BIGINT, p_StageID INT, p_AttendantID INT,
  p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_Name VARCHAR(200), p_Address1 VARCHAR(200),
  p_Address2 VARCHAR(200), p_Address3 VARCHAR(200), p_Address4 VARCHAR(200), p_Address5 VARCHAR(200),
  p_Postcode VARCHAR(200), p_Country VARCHAR(200), p_OldDetails VARCHAR(1600))
BEGIN
  DECLARE v_Event BIGINT;
  CALL misc_TicketAction(p_TicketID, p_StageID, NULL, '002', '001', p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID,
    p_Status, IF(p_OldDetails IS NULL OR p_OldDetails = '', NULL, CONCAT('Previous details: ', p_OldDetails)), NULL, NULL, v_Event);
  CALL tkt_SetAddress(p_TicketID, 1, p_Name, p_Address1, p_Address2, p_Address3, p_Address4, p_Address5, p_Postcode, p_Country,
    p_AttendantID);
  SELECT misc_StageName(p_TicketID);
END //

CREATE PROCEDURE GTKT_SP_ChangeOwnerAddressTMA2004(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_strNewName VARCHAR(200), p_strNewAddress1 VARCHAR(200),
  p_strNewAddress2 VARCHAR(200), p_strNewAddress3 VARCHAR(200), p_strNewAddress4 VARCHAR(200), p_strNewAddress5 VARCHAR(200),
  p_strNewPostcode VARCHAR(200), p_strNewCountry VARCHAR(200), p_strOldDetails VARCHAR(1600))
BEGIN
  CALL misc_ChangeOwner('Owner address changed', p_intTicketId, p_intStageId, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonId, p_strNewName, p_strNewAddress1, p_strNewAddress2, p_strNewAddress3, p_strNewAddress4, p_strNewAddress5,
    p_strNewPostcode, p_strNewCountry, p_strOldDetails);
END //

CREATE PROCEDURE GTKT_SP_ChangeOwnerAddressCCTVMovingContraTMA2004(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_strNewName VARCHAR(200), p_strNewAddress1 VARCHAR(200),
  p_strNewAddress2 VARCHAR(200), p_strNewAddress3 VARCHAR(200), p_strNewAddress4 VARCHAR(200), p_strNewAddress5 VARCHAR(200),
  p_strNewPostcode VARCHAR(200), p_strNewCountry VARCHAR(200))
BEGIN
  CALL misc_ChangeOwner('Owner address changed (CCTV moving contravention)', p_intTicketId, p_intStageId, p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, p_strNewName, p_strNewAddress1, p_strNewAddress2, p_strNewAddress3,
    p_strNewAddress4, p_strNewAddress5, p_strNewPostcode, p_strNewCountry, NULL);
END //

CREATE PROCEDURE GTKT_SP_ChangeOwnerAddressCCTVBusLaneTMA2004(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_strNewName VARCHAR(200), p_strNewAddress1 VARCHAR(200),
  p_strNewAddress2 VARCHAR(200), p_strNewAddress3 VARCHAR(200), p_strNewAddress4 VARCHAR(200), p_strNewAddress5 VARCHAR(200),
  p_strNewPostcode VARCHAR(200), p_strNewCountry VARCHAR(200))
BEGIN
  CALL misc_ChangeOwner('Owner address changed (CCTV bus lane)', p_intTicketId, p_intStageId, p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, p_strNewName, p_strNewAddress1, p_strNewAddress2, p_strNewAddress3,
    p_strNewAddress4, p_strNewAddress5, p_strNewPostcode, p_strNewCountry, NULL);
END //

CREATE PROCEDURE GTKT_SP_ChangeOwnerAddressCCTVParkingEnforcementTMA2004(p_intTicketId INT, p_intAttendantID INT,
  p_strNotes TEXT, p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_strNewName VARCHAR(200),
  p_strNewAddress1 VARCHAR(200), p_strNewAddress2 VARCHAR(200), p_strNewAddress3 VARCHAR(200), p_strNewAddress4 VARCHAR(200),
  p_strNewAddress5 VARCHAR(200), p_strNewPostcode VARCHAR(200), p_strNewCountry VARCHAR(200))
BEGIN
  CALL misc_ChangeOwner('Owner address changed (CCTV parking enforcement)', p_intTicketId, p_intStageId, p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, p_strNewName, p_strNewAddress1, p_strNewAddress2, p_strNewAddress3,
    p_strNewAddress4, p_strNewAddress5, p_strNewPostcode, p_strNewCountry, NULL);
END //

CREATE PROCEDURE GTKT_SP_ChangeOwnerAddressPCNNotServedTMA2004(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_strNewName VARCHAR(200), p_strNewAddress1 VARCHAR(200),
  p_strNewAddress2 VARCHAR(200), p_strNewAddress3 VARCHAR(200), p_strNewAddress4 VARCHAR(200), p_strNewAddress5 VARCHAR(200),
  p_strNewPostcode VARCHAR(200), p_strNewCountry VARCHAR(200))
BEGIN
  CALL misc_ChangeOwner('Owner address changed (PCN not served)', p_intTicketId, p_intStageId, p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonId, p_strNewName, p_strNewAddress1, p_strNewAddress2, p_strNewAddress3,
    p_strNewAddress4, p_strNewAddress5, p_strNewPostcode, p_strNewCountry, NULL);
END //

-- The keeper's details from the licensing authority (VQ5): owner and vehicle; 002 cancelled, 001 moved.
CREATE PROCEDURE GTKT_SP_ProcessDVLAVQ5TMA2004(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_strNewName VARCHAR(200), p_strNewAddress1 VARCHAR(200),
  p_strNewAddress2 VARCHAR(200), p_strNewAddress3 VARCHAR(200), p_strNewAddress4 VARCHAR(200), p_strNewAddress5 VARCHAR(200),
  p_strNewPostcode VARCHAR(200), p_strNewCountry VARCHAR(200), p_strMake VARCHAR(1600), p_strModel VARCHAR(1600),
  p_strColour VARCHAR(1600))
BEGIN
  DECLARE v_Event BIGINT;
  CALL misc_TicketAction(p_intTicketId, p_intStageId, 402, '002', '001', p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonId, 'Keeper details received', NULL, NULL, NULL, v_Event);
  CALL tkt_SetAddress(p_intTicketId, 1, p_strNewName, p_strNewAddress1, p_strNewAddress2, p_strNewAddress3, p_strNewAddress4,
    p_strNewAddress5, p_strNewPostcode, p_strNewCountry, p_intAttendantID);
  UPDATE tbl_Ticket SET nv_Make = COALESCE(p_strMake, nv_Make), nv_Model = COALESCE(p_strModel, nv_Model),
    nv_Colour = COALESCE(p_strColour, nv_Colour)
  WHERE int_TicketID = p_intTicketId;
  SELECT misc_StageName(p_intTicketId);
END //

-- 001 moved (or cancelled), 002 paid, 003 part paid (payments not netting to zero), 100 not allowed next.
CREATE PROCEDURE GTKT_SP_ReIssuePCNTMA2004(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT, p_intReasonID INT,
  p_dtEventDateTime DATETIME, p_intStageID INT, p_nvOwnerName VARCHAR(200), p_nvOwnerAddress1 VARCHAR(200),
  p_nvOwnerAddress2 VARCHAR(200), p_nvOwnerAddress3 VARCHAR(200), p_nvOwnerAddress4 VARCHAR(200), p_nvOwnerAddress5 VARCHAR(200),
  p_nvOwnerPostcode VARCHAR(200), p_nvOwnerCountry VARCHAR(200), p_intCategoryID INT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_Event BIGINT;
  CALL tkt_Check(p_intTicketID, p_intStageID, '001', '001', NULL);
  IF EXISTS (SELECT 1 FROM tbl_Ticket WHERE int_TicketID = p_intTicketID AND mon_Amount > 0 AND mon_Balance <= 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  IF EXISTS (SELECT 1 FROM tbl_Ticket WHERE int_TicketID = p_intTicketID AND mon_Balance <> mon_Amount) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  CALL misc_TicketAction(p_intTicketID, p_intStageID, 403, '001', '001', p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'PCN re-issued', NULL, NULL, NULL, v_Event);
  IF p_nvOwnerName IS NOT NULL THEN
    CALL tkt_SetAddress(p_intTicketID, 1, p_nvOwnerName, p_nvOwnerAddress1, p_nvOwnerAddress2, p_nvOwnerAddress3,
      p_nvOwnerAddress4, p_nvOwnerAddress5, p_nvOwnerPostcode, p_nvOwnerCountry, p_intAttendantID);
  END IF;
  SELECT misc_StageName(p_intTicketID);
END //

-- 001 cancelled, 002 moved, 100 not allowed next; the ticket may be assigned to a user.
CREATE PROCEDURE GTKT_SP_ResubmitToLicensingAuthorityTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intUserAssignedTo INT,
  p_intStageID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  DECLARE v_Event BIGINT;
  CALL misc_TicketAction(p_intTicketID, p_intStageID, 401, '001', '002', p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'Resubmitted to licensing authority', NULL, NULL, NULL, v_Event);
  IF p_intUserAssignedTo IS NOT NULL THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_intUserAssignedTo WHERE int_TicketID = p_intTicketID;
  END IF;
  SELECT misc_StageName(p_intTicketID);
END //

-- Back to the notice to owner, with the owner's details when given and an additional charge.
CREATE PROCEDURE GTKT_SP_ReturnToNTOTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_nvOwnerName VARCHAR(100), p_nvOwnerAddress1 VARCHAR(100), p_nvOwnerAddress2 VARCHAR(100),
  p_nvOwnerAddress3 VARCHAR(100), p_nvOwnerAddress4 VARCHAR(100), p_nvOwnerAddress5 VARCHAR(100), p_nvOwnerPostCode VARCHAR(100),
  p_nvOwnerCountry VARCHAR(100), p_strNotes TEXT, p_intReasonID INT, p_monAdditionalCharge DECIMAL(19,4))
BEGIN
  DECLARE v_Event BIGINT;
  CALL misc_TicketAction(p_intTicketID, p_intStageID, 400, '001', '002', p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'Returned to NTO', NULL, NULL, NULL, v_Event);
  IF p_nvOwnerName IS NOT NULL THEN
    CALL tkt_SetAddress(p_intTicketID, 1, p_nvOwnerName, p_nvOwnerAddress1, p_nvOwnerAddress2, p_nvOwnerAddress3,
      p_nvOwnerAddress4, p_nvOwnerAddress5, p_nvOwnerPostCode, p_nvOwnerCountry, p_intAttendantID);
  END IF;
  CALL misc_AddCharge(p_intTicketID, p_monAdditionalCharge);
  SELECT misc_StageName(p_intTicketID);
END //

CREATE PROCEDURE GTKT_SP_MarkBailiffInstructionReadyTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_intBailiffID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  DECLARE v_Event BIGINT;
  CALL misc_TicketAction(p_intTicketID, p_intStageID, 407, '001', '002', p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'Bailiff instruction ready', NULL, NULL, NULL, v_Event);
  UPDATE tbl_Ticket SET int_BailiffID = p_intBailiffID WHERE int_TicketID = p_intTicketID;
  SELECT misc_StageName(p_intTicketID);
END //

CREATE PROCEDURE GTKT_SP_DebtRegistrationConfirmedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvDesc VARCHAR(200), p_nvStatus VARCHAR(100),
  p_intEventType INT, p_intEventDesc INT, p_bitPayment BIT, p_isBulkAction BIT)
BEGIN
  DECLARE v_Event BIGINT;
  CALL misc_TicketAction(p_intTicketID, p_intStageID, 405, '001', '002', p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, COALESCE(p_nvStatus, 'Debt registration confirmed'), p_nvDesc, p_intEventType, p_intEventDesc, v_Event);
  SELECT misc_StageName(p_intTicketID);
END //

CREATE PROCEDURE GTKT_SP_WarrantRequestConfirmedTMA2004(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvDesc VARCHAR(200), p_nvStatus VARCHAR(100),
  p_intEventType INT, p_intEventDesc INT, p_bitPayment BIT, p_isBulkAction BIT)
BEGIN
  DECLARE v_Event BIGINT;
  CALL misc_TicketAction(p_intTicketID, p_intStageID, 406, '001', '002', p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, COALESCE(p_nvStatus, 'Warrant request confirmed'), p_nvDesc, p_intEventType, p_intEventDesc, v_Event);
  SELECT misc_StageName(p_intTicketID);
END //

-- ---------------------------------------------------------------------------------------------------------
-- Vehicle removal and the pound. Each step moves the removal to a removal stage allowed after its current
-- one (else the caller's p_Code), records an event on the ticket and returns the removal stage's name.

CREATE FUNCTION misc_RemovalStage(p_TicketID BIGINT) RETURNS INT READS SQL DATA
  RETURN (SELECT int_ClampRemStageID FROM tbl_Ticket WHERE int_TicketID = p_TicketID) //

-- A bay of a pound holds one vehicle at a time (received or accepted at the pound).
CREATE FUNCTION misc_BayTaken(p_PoundID INT, p_Bay VARCHAR(50), p_TicketID BIGINT) RETURNS BOOL READS SQL DATA
  RETURN p_Bay IS NOT NULL AND p_Bay <> '' AND EXISTS (SELECT 1 FROM tbl_VehicleRemoval r JOIN tbl_Ticket t ON t.int_TicketID = r.int_TicketID
    WHERE r.int_PoundID = p_PoundID AND r.nv_BayNumber = p_Bay AND r.int_TicketID <> p_TicketID AND t.int_ClampRemStageID IN (422, 423)) //

-- Keeps the removal's details: a NULL leaves a value as it is, an empty bay clears it.
CREATE PROCEDURE misc_SetRemoval(p_TicketID BIGINT, p_PoundID INT, p_Bay VARCHAR(50), p_RVID INT, p_PoundCharge DATETIME)
BEGIN
  INSERT INTO tbl_VehicleRemoval (int_TicketID, int_PoundID, nv_BayNumber, int_RVID, dt_PoundCharge, dt_Updated)
  VALUES (p_TicketID, p_PoundID, NULLIF(p_Bay, ''), p_RVID, p_PoundCharge, NOW())
  ON DUPLICATE KEY UPDATE int_PoundID = COALESCE(p_PoundID, int_PoundID), nv_BayNumber = IF(p_Bay IS NULL, nv_BayNumber, NULLIF(p_Bay, '')),
    int_RVID = COALESCE(p_RVID, int_RVID), dt_PoundCharge = COALESCE(p_PoundCharge, dt_PoundCharge), dt_Updated = NOW();
END //

-- Records a removal action's event on the ticket: its description is p_Desc, else the removal stage's name.
CREATE PROCEDURE misc_RemovalEvent(p_TicketID BIGINT, p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT,
  p_ReasonID INT, p_Status VARCHAR(200), p_EventTypeID INT, p_EventDescID INT, p_OperationID INT, p_Desc VARCHAR(1000))
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_Event BIGINT;
  SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_TicketID;
  CALL core_RecordEvent('Ticket', p_TicketID, p_AttendantID, p_EventDateTime, v_Stage, v_Stage, p_ReasonID, p_Status,
    COALESCE(NULLIF(p_Desc, ''), (SELECT nv_StageName FROM tbl_Stage WHERE int_StageID = misc_RemovalStage(p_TicketID))),
    p_EventTypeID, p_EventDescID, p_OperationID, p_Notes, v_Event);
END //

-- Moves the removal to p_NextStageID when that stage is allowed after its current one, else signals p_Code.
CREATE PROCEDURE misc_RemovalMove(p_TicketID BIGINT, p_NextStageID INT, p_Code VARCHAR(200))
BEGIN
  IF NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = misc_RemovalStage(p_TicketID) AND int_NextStageID = p_NextStageID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_Code;
  END IF;
  UPDATE tbl_Ticket SET int_ClampRemStageID = p_NextStageID WHERE int_TicketID = p_TicketID;
END //

CREATE PROCEDURE misc_RemovalName(p_TicketID BIGINT)
BEGIN
  SELECT nv_StageName FROM tbl_Stage WHERE int_StageID = misc_RemovalStage(p_TicketID);
END //

-- 002 ticket cancelled, moved or finished; 003 the vehicle's removal stage does not allow marking;
-- 001-<text> the pound or removal vehicle named does not exist.
CREATE PROCEDURE GTKT_SP_VehicleMarkedForRemoval(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_monAdditionalCharge DECIMAL(19,4), p_nvVSRCode VARCHAR(10),
  p_intAssignedPound INT, p_intAssignedEnforcementVehicle INT, p_nvLocaleID VARCHAR(10))
BEGIN
  CALL tkt_Check(p_intTicketID, p_intStageID, '002', '002', '002');
  IF misc_RemovalStage(p_intTicketID) IS NOT NULL
     AND NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = misc_RemovalStage(p_intTicketID) AND int_NextStageID = 420) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  IF NULLIF(p_intAssignedPound, 0) IS NOT NULL AND NOT EXISTS (SELECT 1 FROM tbl_Pound WHERE int_PoundID = p_intAssignedPound) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001-The pound assigned does not exist';
  END IF;
  IF NULLIF(p_intAssignedEnforcementVehicle, 0) IS NOT NULL
     AND NOT EXISTS (SELECT 1 FROM tbl_RemovalVehicle WHERE int_RVID = p_intAssignedEnforcementVehicle) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001-The removal vehicle assigned does not exist';
  END IF;
  UPDATE tbl_Ticket SET int_ClampRemStageID = 420 WHERE int_TicketID = p_intTicketID;
  CALL misc_SetRemoval(p_intTicketID, NULLIF(p_intAssignedPound, 0), '', NULLIF(p_intAssignedEnforcementVehicle, 0), NULL);
  UPDATE tbl_VehicleRemoval SET nv_VSRCode = p_nvVSRCode WHERE int_TicketID = p_intTicketID;
  CALL misc_AddCharge(p_intTicketID, p_monAdditionalCharge);
  CALL misc_RemovalEvent(p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID, 'Vehicle marked for removal', NULL, NULL, NULL, NULL);
  CALL misc_RemovalName(p_intTicketID);
END //

-- 001: the ticket is cancelled or its vehicle is not marked for removal.
CREATE PROCEDURE GTKT_SP_VehicleRemoved(p_intAttendantID INT, p_intTicketID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT,
  p_monAdditionalCharge DECIMAL(19,4), p_intAssignedPound INT, p_intReasonID INT, p_intAssignedEnforcementVehicle INT,
  p_nvLocaleID VARCHAR(10))
BEGIN
  IF EXISTS (SELECT 1 FROM tbl_Ticket WHERE int_TicketID = p_intTicketID AND bit_Cancelled = 1) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  CALL misc_RemovalMove(p_intTicketID, 421, '001');
  CALL misc_SetRemoval(p_intTicketID, p_intAssignedPound, NULL, p_intAssignedEnforcementVehicle, NULL);
  CALL misc_AddCharge(p_intTicketID, p_monAdditionalCharge);
  CALL misc_RemovalEvent(p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID, 'Vehicle removed, en route to pound', NULL, NULL, NULL, NULL);
  CALL misc_RemovalName(p_intTicketID);
END //

-- 002 ticket cancelled or moved; 003 already received; 001 the vehicle is not en route to the pound.
CREATE PROCEDURE GTKT_SP_VehicleReceived(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT, p_dtEventDateTime DATETIME,
  p_strNotes TEXT, p_intReasonID INT, p_nvLocaleID VARCHAR(10))
BEGIN
  CALL tkt_Check(p_intTicketID, p_intStageID, '002', '002', NULL);
  IF misc_RemovalStage(p_intTicketID) = 422 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  CALL misc_RemovalMove(p_intTicketID, 422, '001');
  CALL misc_RemovalEvent(p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID, 'Vehicle received at pound', NULL, NULL, NULL, NULL);
  CALL misc_RemovalName(p_intTicketID);
END //

-- Pound steps shared by acceptance and release: 001 ticket cancelled or moved, 100 the ticket's next stage
-- (when saved) not allowed, 002|text the removal stage does not allow the step; the event is recorded.
CREATE PROCEDURE misc_PoundStep(p_TicketID BIGINT, p_StageID INT, p_NextStageID INT, p_SaveStage BIT, p_NextRemovalStage INT,
  p_Code VARCHAR(200), p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_Status VARCHAR(200),
  p_Desc VARCHAR(1000), p_EventTypeID INT, p_EventDescID INT, p_OperationID INT)
BEGIN
  DECLARE v_Event BIGINT;
  IF NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = misc_RemovalStage(p_TicketID) AND int_NextStageID = p_NextRemovalStage) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_Code;
  END IF;
  CALL core_Action('Ticket', p_TicketID, p_StageID, IF(p_SaveStage = 1, p_NextStageID, NULL), p_AttendantID, p_EventDateTime,
    p_Notes, p_ReasonID, p_Status, p_Desc, p_EventTypeID, p_EventDescID, p_OperationID, v_Event);
  UPDATE tbl_Ticket SET int_ClampRemStageID = p_NextRemovalStage WHERE int_TicketID = p_TicketID;
END //

-- 001 / 100 / 002|text as above; 112 the vehicle is already accepted; 111 the bay holds another vehicle.
CREATE PROCEDURE GTKT_SP_VehicleAcceptedAtPound(p_intAttendantID INT, p_int_TicketID BIGINT, p_intStageId INT,
  p_nvStatus VARCHAR(20), p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT, p_intNextStageID INT,
  p_bitSaveStageID BIT, p_bitPayment BIT, p_intOperationID INT, p_nv_LocaleID VARCHAR(20), p_nvOperation VARCHAR(100),
  p_intNextClampRemStage INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonId INT, p_intPoundID INT,
  p_nvBayNumber VARCHAR(100))
BEGIN
  CALL tkt_Check(p_int_TicketID, p_intStageId, '001', '001', NULL);
  IF misc_RemovalStage(p_int_TicketID) = 423 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '112';
  END IF;
  IF misc_BayTaken(p_intPoundID, p_nvBayNumber, p_int_TicketID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '111';
  END IF;
  CALL misc_PoundStep(p_int_TicketID, p_intStageId, p_intNextStageID, p_bitSaveStageID, COALESCE(NULLIF(p_intNextClampRemStage, 0), 423),
    '002|The vehicle has not been received at the pound', p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonId,
    COALESCE(NULLIF(p_nvStatus, ''), 'Vehicle accepted at pound'), p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID);
  CALL misc_SetRemoval(p_int_TicketID, NULLIF(p_intPoundID, 0), COALESCE(p_nvBayNumber, ''), NULL, NULL);
  CALL misc_RemovalName(p_int_TicketID);
END //

CREATE PROCEDURE GTKT_SP_VehicleReleasedFromPound(p_intAttendantID INT, p_int_TicketID BIGINT, p_intStageId INT,
  p_nvStatus VARCHAR(20), p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT, p_intNextStageID INT,
  p_bitSaveStageID BIT, p_bitPayment BIT, p_intOperationID INT, p_nv_LocaleID VARCHAR(20), p_nvOperation VARCHAR(100),
  p_intNextClampRemStage INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonId INT)
BEGIN
  CALL tkt_Check(p_int_TicketID, p_intStageId, '001', '001', NULL);
  CALL misc_PoundStep(p_int_TicketID, p_intStageId, p_intNextStageID, p_bitSaveStageID, COALESCE(NULLIF(p_intNextClampRemStage, 0), 424),
    '002|The vehicle is not in the pound', p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonId,
    COALESCE(NULLIF(p_nvStatus, ''), 'Vehicle released from pound'), p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID);
  CALL misc_RemovalName(p_int_TicketID);
END //

-- 001: the ticket is cancelled or moved, or its removal stage does not allow the move.
CREATE PROCEDURE GTKT_SP_VehicleMovedToAnotherLocation(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_monAdditionalCharge DECIMAL(19,4), p_intAssignedPound INT,
  p_intAssignedEnforcementVehicle INT, p_bitFirstTime BIT, p_nvLocaleID VARCHAR(10))
BEGIN
  CALL tkt_Check(p_intTicketID, p_intStageID, '001', '001', NULL);
  IF p_bitFirstTime = 1 AND misc_RemovalStage(p_intTicketID) IS NULL THEN
    UPDATE tbl_Ticket SET int_ClampRemStageID = 427 WHERE int_TicketID = p_intTicketID;
  ELSE
    CALL misc_RemovalMove(p_intTicketID, 427, '001');
  END IF;
  CALL misc_SetRemoval(p_intTicketID, NULLIF(p_intAssignedPound, 0), '', NULLIF(p_intAssignedEnforcementVehicle, 0), NULL);
  CALL misc_AddCharge(p_intTicketID, p_monAdditionalCharge);
  CALL misc_RemovalEvent(p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID, 'Vehicle moved to another location', NULL, NULL, NULL, NULL);
  CALL misc_RemovalName(p_intTicketID);
END //

-- Sets the removal's charge to the recalculated one, the ticket's amount and balance following the difference.
CREATE PROCEDURE misc_RecalculateCharge(p_TicketID BIGINT, p_Charge DECIMAL(19,4))
BEGIN
  DECLARE v_Old DECIMAL(19,4);
  IF p_Charge IS NOT NULL AND p_Charge > 0 THEN
    SELECT mon_Charge INTO v_Old FROM tbl_VehicleRemoval WHERE int_TicketID = p_TicketID;
    CALL misc_AddCharge(p_TicketID, p_Charge - COALESCE(v_Old, 0));
  END IF;
END //

-- 001 ticket cancelled or moved; 002 the removal was cancelled; 003 the removal stage does not allow disposal.
CREATE PROCEDURE GTKT_SP_DisposeOfVehicle(p_intTicketID INT, p_intAttendantID INT, p_dtEventDateTime DATETIME, p_intStageId INT,
  p_strNotes TEXT, p_intReasonID INT, p_monRecalculateCharge DECIMAL(19,4), p_nvLocaleID VARCHAR(10))
BEGIN
  CALL tkt_Check(p_intTicketID, p_intStageId, '001', '001', NULL);
  IF misc_RemovalStage(p_intTicketID) = 426 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL misc_RemovalMove(p_intTicketID, 425, '003');
  CALL misc_RecalculateCharge(p_intTicketID, p_monRecalculateCharge);
  CALL misc_RemovalEvent(p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID, 'Vehicle disposed of', NULL, NULL, NULL, NULL);
  CALL misc_RemovalName(p_intTicketID);
END //

-- 001 ticket cancelled or moved; 002 the removal is cancelled already; 003 the removal stage does not allow it.
CREATE PROCEDURE GTKT_SP_VehicleRemovalCancellation(p_intTicketID INT, p_intAttendantID INT, p_dtEventDateTime DATETIME,
  p_intStageId INT, p_strNotes TEXT, p_intReasonID INT, p_monRecalculateCharge DECIMAL(19,4), p_nvLocaleID VARCHAR(10))
BEGIN
  CALL tkt_Check(p_intTicketID, p_intStageId, '001', '001', NULL);
  IF misc_RemovalStage(p_intTicketID) = 426 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL misc_RemovalMove(p_intTicketID, 426, '003');
  CALL misc_RecalculateCharge(p_intTicketID, p_monRecalculateCharge);
  CALL misc_RemovalEvent(p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID, 'Vehicle removal cancelled', NULL, NULL, NULL, NULL);
  CALL misc_RemovalName(p_intTicketID);
END //

-- Logs a removal vehicle's crew out (002|text: no such vehicle or not logged in); vehicles marked for removal
-- and not yet taken are freed from it. With a ticket, the ticket must be at p_intStageId (001) and the event
-- goes on the ticket, else on the removal vehicle.
CREATE PROCEDURE GTKT_SP_RemovalForceLogOut(p_intAttendantID INT, p_int_TicketID BIGINT, p_intStageId INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonId INT, p_nvStatus VARCHAR(20), p_nvDesc VARCHAR(1000),
  p_intEventTypeID INT, p_intEventDescID INT, p_intOperationID INT, p_nv_LocaleID VARCHAR(20), p_nvOperation VARCHAR(100),
  p_intEnforceVehicleID INT)
BEGIN
  DECLARE v_Event BIGINT;
  IF NOT EXISTS (SELECT 1 FROM tbl_RemovalVehicle WHERE int_RVID = p_intEnforceVehicleID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002|The removal vehicle does not exist';
  END IF;
  IF NOT EXISTS (SELECT 1 FROM tbl_RemovalVehicle WHERE int_RVID = p_intEnforceVehicleID AND bit_LoggedIn = 1) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002|The removal vehicle is not logged in';
  END IF;
  IF NULLIF(p_int_TicketID, 0) IS NOT NULL THEN
    CALL core_Action('Ticket', p_int_TicketID, p_intStageId, NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonId,
      COALESCE(NULLIF(p_nvStatus, ''), 'Removal vehicle logged out'), p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID, v_Event);
  ELSE
    CALL core_RecordEvent('RemovalVehicle', p_intEnforceVehicleID, p_intAttendantID, p_dtEventDateTime, NULL, NULL, p_intReasonId,
      COALESCE(NULLIF(p_nvStatus, ''), 'Removal vehicle logged out'), p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID,
      p_strNotes, v_Event);
  END IF;
  UPDATE tbl_RemovalVehicle SET bit_LoggedIn = 0, dt_LoggedOut = COALESCE(p_dtEventDateTime, NOW()) WHERE int_RVID = p_intEnforceVehicleID;
  UPDATE tbl_VehicleRemoval r JOIN tbl_Ticket t ON t.int_TicketID = r.int_TicketID SET r.int_RVID = NULL
  WHERE r.int_RVID = p_intEnforceVehicleID AND t.int_ClampRemStageID = 420;
  SELECT 'Logged out';
END //

-- Sets a removal's stage, pound, bay and removal vehicle, the action to take going into the event's notes: 001 the bay
-- holds another vehicle, 002 the removal vehicle is carrying another vehicle to the pound. Returns the new removal
-- stage's name.
CREATE PROCEDURE GTKT_SP_ChangePVTRemovalStage(p_intObjectID BIGINT, p_intAttendantID INT, p_strNotes TEXT,
  p_nvLocaleID VARCHAR(10), p_intStageId INT, p_intReasonId INT, p_intPoundID INT, p_pstrDescCol VARCHAR(200),
  p_pintEventDescID INT, p_pintEventTypeID INT, p_intOperationID INT, p_pstrStatus VARCHAR(50), p_intNewRemovalStageID INT,
  p_nvBayNumber VARCHAR(50), p_nvActionToTake VARCHAR(200), p_intRVID INT, p_dtPoundChargeDate DATETIME)
BEGIN
  DECLARE v_Pound INT DEFAULT COALESCE(NULLIF(p_intPoundID, 0), (SELECT int_PoundID FROM tbl_VehicleRemoval WHERE int_TicketID = p_intObjectID));
  DECLARE v_Event BIGINT;
  IF misc_BayTaken(v_Pound, p_nvBayNumber, p_intObjectID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  IF NULLIF(p_intRVID, 0) IS NOT NULL AND EXISTS (SELECT 1 FROM tbl_VehicleRemoval r JOIN tbl_Ticket t ON t.int_TicketID = r.int_TicketID
      WHERE r.int_RVID = p_intRVID AND r.int_TicketID <> p_intObjectID AND t.int_ClampRemStageID = 421) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  UPDATE tbl_Ticket SET int_ClampRemStageID = p_intNewRemovalStageID WHERE int_TicketID = p_intObjectID;
  CALL misc_SetRemoval(p_intObjectID, v_Pound, p_nvBayNumber, NULLIF(p_intRVID, 0), p_dtPoundChargeDate);
  CALL misc_RemovalEvent(p_intObjectID, p_intAttendantID, NULL, CONCAT_WS('; ', p_strNotes, NULLIF(p_nvActionToTake, '')),
    p_intReasonId, COALESCE(NULLIF(p_pstrStatus, ''), 'Removal stage changed'), p_pintEventTypeID, p_pintEventDescID,
    p_intOperationID, p_pstrDescCol);
  CALL misc_RemovalName(p_intObjectID);
END //

-- ---------------------------------------------------------------------------------------------------------
-- Handhelds, maps and messages.

-- The names behind a handheld's ids: plate country, category and type, the location and its zone, the attendant.
CREATE PROCEDURE GTKT_SP_HHQueryWS(p_intCountryID INT, p_intCategoryID INT, p_intTypeID INT, p_intLocationID INT,
  p_intAttendantID INT)
BEGIN
  SELECT (SELECT nv_VehiclePlateCountry FROM tbl_VehiclePlateCountry WHERE int_VehiclePlateCountryID = p_intCountryID) AS nv_VehiclePlateCountry,
    (SELECT nv_VehiclePlateCategory FROM tbl_VehiclePlateCategory WHERE int_VehiclePlateCategoryID = p_intCategoryID) AS nv_VehiclePlateCategory,
    (SELECT nv_VehiclePlateType FROM tbl_VehiclePlateType WHERE int_VehiclePlateTypeID = p_intTypeID) AS nv_VehiclePlateType,
    (SELECT z.nv_ZoneName FROM tbl_Location l JOIN tbl_Zone z ON z.int_ZoneID = l.int_ZoneID WHERE l.int_LocationID = p_intLocationID) AS nv_ZoneName,
    (SELECT nv_LocationName FROM tbl_Location WHERE int_LocationID = p_intLocationID) AS nv_LocationName,
    (SELECT nv_AttendantName FROM tbl_Attendant WHERE int_AttendantID = p_intAttendantID) AS nv_AttendantName;
END //

-- 'Success' when the handheld has an active ticket range allocated in the organisation to the user of that
-- login name, else 'Fail'.
CREATE PROCEDURE GTKT_SP_CheckTicketRangeAllocations(p_nv_HandheldId VARCHAR(50), p_nv_AttendantName VARCHAR(50),
  p_nv_Operation VARCHAR(100), p_nv_LocaleID VARCHAR(5), p_int_OrganisationId INT)
BEGIN
  SELECT IF(EXISTS (SELECT 1 FROM tbl_TicketRangeAllocation r JOIN tbl_Attendant a ON a.int_AttendantID = r.int_AttendantID
      WHERE r.nv_HandheldID = p_nv_HandheldId AND a.nv_LoginPrintID = p_nv_AttendantName
        AND r.int_OrganisationID = p_int_OrganisationId AND r.bit_Active = 1), 'Success', 'Fail') AS Valid;
END //

-- One beat street point, under its beat (made when new); returns the beat id. A beat needs a name.
CREATE PROCEDURE GTKT_SP_Mapping_ImportBeatXML(p_nvOperation VARCHAR(100), p_nvBeatGroup VARCHAR(1000), p_nvBeatName VARCHAR(100),
  p_nvBeatStreet VARCHAR(100), p_FloatLat DOUBLE, p_FloatLong DOUBLE)
BEGIN
  DECLARE v_Beat INT;
  IF p_nvBeatName IS NULL OR TRIM(p_nvBeatName) = '' THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'A beat needs a name';
  END IF;
  INSERT IGNORE INTO tbl_Beat (nv_BeatGroup, nv_BeatName) VALUES (COALESCE(p_nvBeatGroup, ''), p_nvBeatName);
  SELECT int_BeatID INTO v_Beat FROM tbl_Beat WHERE nv_BeatGroup = COALESCE(p_nvBeatGroup, '') AND nv_BeatName = p_nvBeatName;
  INSERT INTO tbl_BeatPoint (int_BeatID, nv_Street, fl_Latitude, fl_Longitude) VALUES (v_Beat, p_nvBeatStreet, p_FloatLat, p_FloatLong);
  SELECT CAST(v_Beat AS CHAR);
END //

-- A message to the attendants whose ids are listed in p_nvMessageSendTo; 001 when none of them exists.
-- Returns the message id.
CREATE PROCEDURE GTKT_SP_Mapping_InsertMessage(p_nvOperation VARCHAR(100), p_nvMessageText VARCHAR(1000), p_nvFormat VARCHAR(100),
  p_bitDirection BIT, p_nvMessageType VARCHAR(100), p_intLoggedInUserID INT, p_nvMessageSendTo VARCHAR(500), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_Message BIGINT;
  DECLARE v_To VARCHAR(500) DEFAULT REPLACE(COALESCE(p_nvMessageSendTo, ''), ' ', '');
  IF NOT EXISTS (SELECT 1 FROM tbl_Attendant WHERE FIND_IN_SET(int_AttendantID, v_To) > 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  INSERT INTO tbl_Message (nv_Operation, nv_MessageText, nv_Format, bit_Direction, nv_MessageType, int_FromAttendantID, nv_SendTo)
  VALUES (p_nvOperation, p_nvMessageText, p_nvFormat, p_bitDirection, p_nvMessageType, p_intLoggedInUserID, p_nvMessageSendTo);
  SET v_Message = LAST_INSERT_ID();
  INSERT INTO tbl_MessageRecipient (int_MessageID, int_AttendantID)
  SELECT v_Message, int_AttendantID FROM tbl_Attendant WHERE FIND_IN_SET(int_AttendantID, v_To) > 0;
  SELECT CAST(v_Message AS CHAR);
END //

-- ---------------------------------------------------------------------------------------------------------
-- Reports, statistics and the parking-machine feed.

CREATE PROCEDURE GTKT_SP_GenericReportEvents(p_nvOperation VARCHAR(50), p_int_AttendantID INT, p_intNoOfRecords INT,
  p_dtFromDate DATETIME, p_dtToDate DATETIME)
BEGIN
  IF p_dtFromDate > p_dtToDate THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The report starts after it ends';
  END IF;
  INSERT INTO tbl_ReportEvent (int_AttendantID, int_NoOfRecords, dt_FromDate, dt_ToDate)
  VALUES (p_int_AttendantID, p_intNoOfRecords, p_dtFromDate, p_dtToDate);
  SELECT 'Report details saved';
END //

-- PCNs issued between the dates (inclusive), their outstanding balance and what was paid on them.
CREATE PROCEDURE GTKT_SP_PVTIssuediPhone(p_dtFrom DATETIME, p_dtTo DATETIME)
BEGIN
  SELECT COUNT(*) AS PVTIssued, COALESCE(SUM(mon_Balance), 0) AS BalanceOutstanding,
    COALESCE(SUM(mon_Amount - mon_Balance), 0) AS PaymentDone
  FROM tbl_Ticket WHERE dt_Issued >= p_dtFrom AND dt_Issued < p_dtTo + INTERVAL 1 DAY;
END //

-- The next p_noRecords payments of tickets (source type 0) and permits (1) after payment p_paymentID, in id order (the
-- two payment tables share the ids of seq_PaymentID), with the place of the ticket or permit.
CREATE PROCEDURE GTKT_SP_GetPaymentEvents(p_paymentID BIGINT, p_noRecords INT)
BEGIN
  SELECT * FROM (
    SELECT p.int_PaymentID, COALESCE(p.int_PaymentTypeID, 0) AS PaymentTypeID, p.dt_PaymentDate, p.dt_Created AS dt_InsertDateAndTime,
      p.mon_Amount AS mon_PaymentTotal, p.nv_CardNumber AS CardNumber, 0 AS int_SourceType, p.int_CardTypeID AS CardTypeID,
      l.nv_LocationName AS Location
    FROM tbl_Payment p JOIN tbl_Ticket t ON t.int_TicketID = p.int_ObjectID LEFT JOIN tbl_Location l ON l.int_LocationID = t.int_LocationID
    WHERE p.nv_ObjectType = 'Ticket' AND p.int_PaymentID > COALESCE(p_paymentID, 0)
    UNION ALL
    SELECT p.int_PaymentID, COALESCE(p.int_PaymentTypeID, 0), p.dt_PaymentDate, p.dt_Created, p.mon_Amount, p.nv_CardNumber, 1,
      p.int_CardTypeID, l.nv_LocationName
    FROM tbl_PermitPayment p JOIN tbl_Permit m ON m.int_PermitID = p.int_ObjectID LEFT JOIN tbl_Location l ON l.int_LocationID = m.int_LocationID
    WHERE p.nv_ObjectType = 'Permit' AND p.int_PaymentID > COALESCE(p_paymentID, 0)
  ) e ORDER BY int_PaymentID LIMIT p_noRecords;
END //

DELIMITER ;
