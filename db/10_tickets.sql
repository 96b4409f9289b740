-- Tickets (PCN/PVT) and their life cycle: the ticket's vehicle, contacts and addresses, contraventions,
-- locations, handhelds, the ticket stages (100..199) with their next-allowed stages, fines, and the ticket
-- action procedures. Each action checks the ticket (tkt_Check) and moves it and records the event through
-- core_Action (db/01_core.sql).
USE torriza_council;

-- The columns tickets need beyond the core ones: the vehicle, what was observed, the next stage date, ...
ALTER TABLE tbl_Ticket
  ADD COLUMN IF NOT EXISTS nv_WarningNoticeNumber VARCHAR(20),
  ADD COLUMN IF NOT EXISTS nv_Make VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_Model VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_Colour VARCHAR(20),
  ADD COLUMN IF NOT EXISTS nv_Type VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_LAMake VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_LAModel VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_PlateCountry VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_PlateCategory VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_PlateType VARCHAR(100),
  ADD COLUMN IF NOT EXISTS int_VehiclePlateCountryID INT,
  ADD COLUMN IF NOT EXISTS int_VehiclePlateCategoryID INT,
  ADD COLUMN IF NOT EXISTS int_VehiclePlateTypeID INT,
  ADD COLUMN IF NOT EXISTS nv_HandHeldID VARCHAR(50),
  ADD COLUMN IF NOT EXISTS int_ContraventionID INT,
  ADD COLUMN IF NOT EXISTS int_LocationID INT,
  ADD COLUMN IF NOT EXISTS int_EZoneID INT,
  ADD COLUMN IF NOT EXISTS int_TaxTypeID INT,
  ADD COLUMN IF NOT EXISTS nv_TaxNumber VARCHAR(20),
  ADD COLUMN IF NOT EXISTS dt_TaxExpireDate DATETIME,
  ADD COLUMN IF NOT EXISTS bit_TaxDisplayed BIT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS nv_AffixedVehicle VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ValvePosition VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_BitValues VARCHAR(8),
  ADD COLUMN IF NOT EXISTS int_Priority INT,
  ADD COLUMN IF NOT EXISTS dt_DiscExpiry DATETIME,
  ADD COLUMN IF NOT EXISTS nv_SpecialIndicator VARCHAR(50),
  ADD COLUMN IF NOT EXISTS dt_ObservedFrom DATETIME,
  ADD COLUMN IF NOT EXISTS int_ObservedMinutes INT,
  ADD COLUMN IF NOT EXISTS nv_PnDSerialNumber VARCHAR(100),
  ADD COLUMN IF NOT EXISTS dt_PnDStartDateTime DATETIME,
  ADD COLUMN IF NOT EXISTS dt_PnDEndDateTime DATETIME,
  ADD COLUMN IF NOT EXISTS mon_PnDAmount DECIMAL(19,4),
  ADD COLUMN IF NOT EXISTS nv_DBSerialNumber VARCHAR(100),
  ADD COLUMN IF NOT EXISTS dt_DBExpiryDateTime DATETIME,
  ADD COLUMN IF NOT EXISTS mon_EPContraventionCost DECIMAL(19,4),
  ADD COLUMN IF NOT EXISTS nt_XMLData TEXT,
  ADD COLUMN IF NOT EXISTS nv_LocaleID VARCHAR(10),
  ADD COLUMN IF NOT EXISTS dt_NextStageDate DATETIME,
  ADD COLUMN IF NOT EXISTS bit_IsPaid BIT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS int_BailiffID INT,
  ADD COLUMN IF NOT EXISTS mon_RefundAmount DECIMAL(19,4),
  ADD COLUMN IF NOT EXISTS dt_RefundDate DATETIME,
  ADD COLUMN IF NOT EXISTS nv_RefundChequeNumber VARCHAR(35),
  ADD COLUMN IF NOT EXISTS nv_RefundContactName VARCHAR(50),
  ADD COLUMN IF NOT EXISTS dt_WriteOffDate DATETIME,
  ADD COLUMN IF NOT EXISTS int_ReasonID INT,
  ADD COLUMN IF NOT EXISTS nv_CaseNumber VARCHAR(50),
  ADD COLUMN IF NOT EXISTS int_HearingTypeID INT,
  ADD COLUMN IF NOT EXISTS dt_CaseHearingDate DATETIME,
  ADD COLUMN IF NOT EXISTS dt_EvidenceSubmitBy DATETIME,
  ADD COLUMN IF NOT EXISTS mon_AdjustedDifference DECIMAL(19,4) NOT NULL DEFAULT 0;

CREATE TABLE IF NOT EXISTS tbl_Contravention (
  int_ContraventionID INT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT,
  nv_ContraventionCode VARCHAR(20),
  nv_Description VARCHAR(400),
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS tbl_Location (
  int_LocationID INT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT,
  nv_LocationName VARCHAR(200) NOT NULL,
  nv_Latitude VARCHAR(30),
  nv_Longitude VARCHAR(30)
);

CREATE TABLE IF NOT EXISTS tbl_HandHeld (
  int_HandHeldID INT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT,
  nv_HandHeldID VARCHAR(50) NOT NULL
);

-- 1 owner (registered keeper), 2 driver, 3 correspondence.
CREATE TABLE tbl_ContactCategory (
  int_ContactCategoryID INT PRIMARY KEY,
  nv_ContactCategory VARCHAR(100) NOT NULL
);

-- Contacts and addresses of a ticket, a scratch card ('ScratchCard') or an organisation ('Organisation');
-- bit_Current marks the contact in use for its category.
CREATE TABLE tbl_Contact (
  int_ContactID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_ContactCategoryID INT,
  nv_ContactName VARCHAR(200),
  nv_Salutation VARCHAR(10),
  nv_FirstName VARCHAR(100),
  nv_SurName VARCHAR(100),
  nv_BusinessName VARCHAR(100),
  nv_HouseNumberName VARCHAR(100),
  nv_StreetName VARCHAR(100),
  nv_FlatNumberName VARCHAR(100),
  nv_FlatAptType VARCHAR(100),
  nv_Address1 VARCHAR(200), nv_Address2 VARCHAR(200), nv_Address3 VARCHAR(200),
  nv_Address4 VARCHAR(200), nv_Address5 VARCHAR(200),
  nv_PostCode VARCHAR(100),
  nv_Country VARCHAR(100),
  nv_Email VARCHAR(100),
  nv_PhoneNo VARCHAR(100),
  nv_MobileNo VARCHAR(50),
  nv_Comment VARCHAR(100),
  nv_Language VARCHAR(100),
  bit_Current BIT NOT NULL DEFAULT 1,
  int_ModifiedBy INT,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE tbl_ProofOfOwnership (
  int_ProofOfOwnershipID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_TicketID BIGINT NOT NULL,
  int_EventID BIGINT,
  bit_IsOwner BIT NOT NULL DEFAULT 0,
  int_ProofOfVehicleOwnership INT,
  int_ProofOfIdentityOwner INT,
  nv_ProofOfIdentityNonOwner VARCHAR(100),
  nv_ProofOfIdentityNonOwnerOther VARCHAR(400),
  nt_TextDesc TEXT
);

-- Fines imported from the court's batch files; their stages are of object type 'Fine'.
CREATE TABLE tbl_Fine (
  int_FineID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT,
  int_StageID INT NOT NULL,
  int_PreviousStageID INT,
  int_FineBatchFileID INT,
  nv_FineNumber VARCHAR(50),
  nv_StatusType VARCHAR(20), nv_CompanyCode VARCHAR(20), nv_DistrictCourtCode VARCHAR(20), nv_DCOfficeName VARCHAR(20),
  nv_DefaulterACcode VARCHAR(20), nv_DefaulterID VARCHAR(20), nv_CaseNumber VARCHAR(20),
  nv_OffenceCode VARCHAR(100), nv_OffenceDescription VARCHAR(100), nv_ExternalFineID VARCHAR(20),
  nv_CourtVenueCode VARCHAR(20), nv_CourtVenueDesc VARCHAR(50), nv_Status VARCHAR(20),
  dt_DueDate DATETIME, dt_CourtDate DATETIME, dt_Imported DATETIME, dt_Extract DATETIME,
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Balance DECIMAL(19,4) NOT NULL DEFAULT 0,
  nv_ContactName VARCHAR(100), nv_ContactAddr1 VARCHAR(100), nv_FileName VARCHAR(100),
  bit_Closed BIT NOT NULL DEFAULT 0
);

-- The state machine: where a ticket goes on its own when its stage's time is up.
CREATE TABLE tbl_StageTimeout (
  int_StageID INT PRIMARY KEY,
  int_AutoNextStageID INT NOT NULL,
  int_Days INT NOT NULL DEFAULT 28
);

INSERT INTO tbl_Stage (int_StageID, nv_StageName, nv_ObjectType, bit_FinishState) VALUES
  (100, 'PCN issued', 'Ticket', 0),
  (101, 'Notice to owner', 'Ticket', 0),
  (102, 'Keeper enquiry sent to licensing authority', 'Ticket', 0),
  (103, 'Charge certificate', 'Ticket', 0),
  (104, 'Debt registered', 'Ticket', 0),
  (111, 'Warrant request confirmed', 'Ticket', 0),
  (106, 'Warrant issued, bailiff instructed', 'Ticket', 0),
  (107, 'Written off', 'Ticket', 0),
  (108, 'Cancelled', 'Ticket', 1),
  (109, 'Closed', 'Ticket', 1),
  (110, 'Cancelled, letter sent', 'Ticket', 1),
  (120, 'Awaiting payment', 'Ticket', 0),
  (180, 'Fine imported', 'Fine', 0),
  (181, 'Fine closed', 'Fine', 1);

INSERT INTO tbl_NextStage (int_StageID, int_NextStageID) VALUES
  (100, 101), (100, 107), (100, 108), (100, 109), (100, 110),
  (101, 100), (101, 102), (101, 103), (101, 107), (101, 108), (101, 109), (101, 110),
  (102, 101), (102, 108), (102, 109),
  (103, 100), (103, 104), (103, 107), (103, 108), (103, 109),
  (104, 111), (104, 107), (104, 108), (104, 109),
  (111, 106), (111, 107), (111, 108), (111, 109),
  (106, 107), (106, 108), (106, 109),
  (107, 101), (107, 103), (107, 104), (107, 111), (107, 106),
  (180, 181);

INSERT INTO tbl_StageTimeout (int_StageID, int_AutoNextStageID, int_Days) VALUES (100, 101, 28), (101, 103, 28), (103, 104, 14);

INSERT INTO tbl_ContactCategory (int_ContactCategoryID, nv_ContactCategory) VALUES (1, 'Owner'), (2, 'Driver'), (3, 'Correspondence');
INSERT INTO tbl_Contravention (int_OrganisationID, nv_ContraventionCode, nv_Description, mon_Amount)
  VALUES (1, '01', 'Parked in a restricted street during prescribed hours', 70);
INSERT INTO tbl_Location (int_OrganisationID, nv_LocationName, nv_Latitude, nv_Longitude) VALUES (1, 'High Street', '51.5007', '-0.1246');
INSERT INTO tbl_HandHeld (int_OrganisationID, nv_HandHeldID) VALUES (1, 'HH001');

DELIMITER //

-- The ticket must exist and not be cancelled (else p_CancelledCode), be at p_StageID (else p_MovedCode) and,
-- when p_FinishCode is given, not be at a finish stage (else p_FinishCode).
CREATE PROCEDURE tkt_Check(p_TicketID BIGINT, p_StageID INT, p_CancelledCode VARCHAR(3), p_MovedCode VARCHAR(3), p_FinishCode VARCHAR(3))
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_Cancelled INT;
  DECLARE v_Finish INT DEFAULT 0;
  SELECT t.int_StageID, t.bit_Cancelled, COALESCE(s.bit_FinishState, 0) INTO v_Stage, v_Cancelled, v_Finish
    FROM tbl_Ticket t LEFT JOIN tbl_Stage s ON s.int_StageID = t.int_StageID WHERE t.int_TicketID = p_TicketID;
  IF v_Stage IS NULL OR v_Cancelled = 1 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_CancelledCode;
  END IF;
  IF v_Stage <> COALESCE(p_StageID, -1) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_MovedCode;
  END IF;
  IF p_FinishCode IS NOT NULL AND v_Finish = 1 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = p_FinishCode;
  END IF;
END //

-- A ticket action: tkt_Check with the caller's codes, then core_Action (next stage allowed else 100, move,
-- event and notes).
CREATE PROCEDURE tkt_Act(p_TicketID BIGINT, p_StageID INT, p_NextStageID INT, p_CancelledCode VARCHAR(3), p_MovedCode VARCHAR(3),
  p_FinishCode VARCHAR(3), p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_Status VARCHAR(200),
  p_Desc VARCHAR(1000), OUT p_EventID BIGINT)
BEGIN
  CALL tkt_Check(p_TicketID, p_StageID, p_CancelledCode, p_MovedCode, p_FinishCode);
  CALL core_Action('Ticket', p_TicketID, p_StageID, p_NextStageID, p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID,
    p_Status, p_Desc, NULL, NULL, NULL, p_EventID);
END //

-- Adds a contact to an object, or changes contact p_ContactID; a new contact becomes the current one of its
-- category. Returns the contact id in p_ContactIDOut.
CREATE PROCEDURE tkt_SaveContact(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_ContactID BIGINT, p_CategoryID INT,
  p_Name VARCHAR(200), p_Salutation VARCHAR(10), p_FirstName VARCHAR(100), p_SurName VARCHAR(100),
  p_A1 VARCHAR(200), p_A2 VARCHAR(200), p_A3 VARCHAR(200), p_A4 VARCHAR(200), p_A5 VARCHAR(200),
  p_PostCode VARCHAR(100), p_Country VARCHAR(100), p_Email VARCHAR(100), p_PhoneNo VARCHAR(100), p_MobileNo VARCHAR(50),
  p_Comment VARCHAR(100), p_BusinessName VARCHAR(100), p_HouseNumberName VARCHAR(100), p_StreetName VARCHAR(100),
  p_FlatNumberName VARCHAR(100), p_FlatAptType VARCHAR(100), p_Language VARCHAR(100), p_AttendantID INT,
  OUT p_ContactIDOut BIGINT)
BEGIN
  IF COALESCE(p_ContactID, 0) > 0 THEN
    UPDATE tbl_Contact SET int_ContactCategoryID = COALESCE(p_CategoryID, int_ContactCategoryID), nv_ContactName = p_Name,
      nv_Salutation = p_Salutation, nv_FirstName = p_FirstName, nv_SurName = p_SurName, nv_Address1 = p_A1, nv_Address2 = p_A2,
      nv_Address3 = p_A3, nv_Address4 = p_A4, nv_Address5 = p_A5, nv_PostCode = p_PostCode, nv_Country = p_Country,
      nv_Email = p_Email, nv_PhoneNo = p_PhoneNo, nv_MobileNo = p_MobileNo, nv_Comment = p_Comment,
      nv_BusinessName = p_BusinessName, nv_HouseNumberName = p_HouseNumberName, nv_StreetName = p_StreetName,
      nv_FlatNumberName = p_FlatNumberName, nv_FlatAptType = p_FlatAptType, nv_Language = p_Language, int_ModifiedBy = p_AttendantID
    WHERE int_ContactID = p_ContactID AND nv_ObjectType = p_ObjectType AND int_ObjectID = p_ObjectID;
    SET p_ContactIDOut = p_ContactID;
  ELSE
    UPDATE tbl_Contact SET bit_Current = 0
    WHERE nv_ObjectType = p_ObjectType AND int_ObjectID = p_ObjectID AND int_ContactCategoryID <=> p_CategoryID;
    INSERT INTO tbl_Contact (nv_ObjectType, int_ObjectID, int_ContactCategoryID, nv_ContactName, nv_Salutation, nv_FirstName,
      nv_SurName, nv_Address1, nv_Address2, nv_Address3, nv_Address4, nv_Address5, nv_PostCode, nv_Country, nv_Email, nv_PhoneNo,
      nv_MobileNo, nv_Comment, nv_BusinessName, nv_HouseNumberName, nv_StreetName, nv_FlatNumberName, nv_FlatAptType,
      nv_Language, int_ModifiedBy)
    VALUES (p_ObjectType, p_ObjectID, p_CategoryID, p_Name, p_Salutation, p_FirstName, p_SurName, p_A1, p_A2, p_A3, p_A4, p_A5,
      p_PostCode, p_Country, p_Email, p_PhoneNo, p_MobileNo, p_Comment, p_BusinessName, p_HouseNumberName, p_StreetName,
      p_FlatNumberName, p_FlatAptType, p_Language, p_AttendantID);
    SET p_ContactIDOut = LAST_INSERT_ID();
  END IF;
END //

-- Gives a ticket a new current name and address of a category (1 owner, 2 driver, ...), when a name or
-- first address line is given.
CREATE PROCEDURE tkt_SetAddress(p_TicketID BIGINT, p_CategoryID INT, p_Name VARCHAR(200), p_A1 VARCHAR(200), p_A2 VARCHAR(200),
  p_A3 VARCHAR(200), p_A4 VARCHAR(200), p_A5 VARCHAR(200), p_PostCode VARCHAR(100), p_Country VARCHAR(100), p_AttendantID INT)
BEGIN
  DECLARE v_ContactID BIGINT;
  IF p_Name IS NOT NULL OR p_A1 IS NOT NULL THEN
    CALL tkt_SaveContact('Ticket', p_TicketID, NULL, p_CategoryID, p_Name, NULL, NULL, NULL, p_A1, p_A2, p_A3, p_A4, p_A5,
      p_PostCode, p_Country, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, p_AttendantID, v_ContactID);
  END IF;
END //

-- Issues a ticket (from a handheld or the back office). 001: a ticket of that PCN or warning notice number
-- exists; 002: the handheld is not known. Returns strResult and intTicketId.
CREATE PROCEDURE tkt_AddTicket(p_Operation VARCHAR(100), p_OrganisationID INT, p_StageID INT, p_WarningNoticeNumber VARCHAR(20),
  p_TicketNumber VARCHAR(20), p_Issued DATETIME, p_AttendantID INT, p_Reg VARCHAR(20), p_Make VARCHAR(50), p_Model VARCHAR(50),
  p_Colour VARCHAR(20), p_HandheldID VARCHAR(50), p_Type VARCHAR(50), p_Notes TEXT, p_ContraventionID INT, p_TaxTypeID INT,
  p_TaxNumber VARCHAR(20), p_AffixedVehicle VARCHAR(100), p_ValvePosition VARCHAR(50), p_BitValues VARCHAR(8), p_LocationID INT,
  p_EZoneID INT, p_OwnerName VARCHAR(100), p_OwnerAddr1 VARCHAR(100), p_OwnerAddr2 VARCHAR(100), p_OwnerAddr3 VARCHAR(100),
  p_OwnerAddr4 VARCHAR(100), p_OwnerAddr5 VARCHAR(100), p_OwnerPostCode VARCHAR(100), p_OwnerCountry VARCHAR(100),
  p_UserAssignedTo INT, p_Priority INT, p_DiscExpiry DATETIME, p_SpecialIndicator VARCHAR(50), p_ObservedFrom DATETIME,
  p_ObservedMinutes INT, p_TaxExpirationDate DATETIME, p_TaxDisplayed BIT, p_PnDSerialNumber VARCHAR(100),
  p_PnDStart DATETIME, p_PnDEnd DATETIME, p_PnDAmount DECIMAL(19,4), p_DBSerialNumber VARCHAR(100), p_DBExpiry DATETIME,
  p_Attachment1 LONGBLOB, p_FileName1 VARCHAR(500), p_Attachment2 LONGBLOB, p_FileName2 VARCHAR(500),
  p_Attachment3 LONGBLOB, p_FileName3 VARCHAR(500), p_Attachment4 LONGBLOB, p_FileName4 VARCHAR(500),
  p_EPContraventionCost DECIMAL(19,4), p_XMLData TEXT, p_PlateCountry VARCHAR(100), p_PlateCategory VARCHAR(100),
  p_PlateType VARCHAR(100), p_LocaleID VARCHAR(10), p_PlateCountryID INT, p_PlateCategoryID INT, p_PlateTypeID INT)
BEGIN
  DECLARE v_TicketID BIGINT;
  DECLARE v_Amount DECIMAL(19,4);
  DECLARE v_EventID BIGINT;
  IF EXISTS (SELECT 1 FROM tbl_Ticket WHERE int_OrganisationID <=> p_OrganisationID
      AND (nv_PCNNumber = p_TicketNumber OR nv_WarningNoticeNumber = p_WarningNoticeNumber)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  IF COALESCE(p_HandheldID, '') <> '' AND NOT EXISTS (SELECT 1 FROM tbl_HandHeld WHERE nv_HandHeldID = p_HandheldID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  SET v_Amount = COALESCE(p_EPContraventionCost, (SELECT mon_Amount FROM tbl_Contravention WHERE int_ContraventionID = p_ContraventionID), 0);
  INSERT INTO tbl_Ticket (nv_PCNNumber, nv_WarningNoticeNumber, int_OrganisationID, int_AttendantID, int_StageID, nv_VRM, dt_Issued,
    mon_Amount, mon_Balance, int_AssignedTo, nv_Make, nv_Model, nv_Colour, nv_Type, nv_HandHeldID, int_ContraventionID,
    int_LocationID, int_EZoneID, int_TaxTypeID, nv_TaxNumber, dt_TaxExpireDate, bit_TaxDisplayed, nv_AffixedVehicle,
    nv_ValvePosition, nv_BitValues, int_Priority, dt_DiscExpiry, nv_SpecialIndicator, dt_ObservedFrom, int_ObservedMinutes,
    nv_PnDSerialNumber, dt_PnDStartDateTime, dt_PnDEndDateTime, mon_PnDAmount, nv_DBSerialNumber, dt_DBExpiryDateTime,
    mon_EPContraventionCost, nt_XMLData, nv_PlateCountry, nv_PlateCategory, nv_PlateType, nv_LocaleID,
    int_VehiclePlateCountryID, int_VehiclePlateCategoryID, int_VehiclePlateTypeID)
  VALUES (p_TicketNumber, p_WarningNoticeNumber, p_OrganisationID, p_AttendantID, p_StageID, p_Reg, COALESCE(p_Issued, NOW()),
    v_Amount, v_Amount, NULLIF(p_UserAssignedTo, 0), p_Make, p_Model, p_Colour, p_Type, p_HandheldID, p_ContraventionID,
    p_LocationID, p_EZoneID, p_TaxTypeID, p_TaxNumber, p_TaxExpirationDate, COALESCE(p_TaxDisplayed, 0), p_AffixedVehicle,
    p_ValvePosition, p_BitValues, p_Priority, p_DiscExpiry, p_SpecialIndicator, p_ObservedFrom, p_ObservedMinutes,
    p_PnDSerialNumber, p_PnDStart, p_PnDEnd, p_PnDAmount, p_DBSerialNumber, p_DBExpiry,
    p_EPContraventionCost, p_XMLData, p_PlateCountry, p_PlateCategory, p_PlateType, p_LocaleID,
    p_PlateCountryID, p_PlateCategoryID, p_PlateTypeID);
  SET v_TicketID = LAST_INSERT_ID();
  CALL tkt_SetAddress(v_TicketID, 1, p_OwnerName, p_OwnerAddr1, p_OwnerAddr2, p_OwnerAddr3, p_OwnerAddr4, p_OwnerAddr5,
    p_OwnerPostCode, p_OwnerCountry, p_AttendantID);
  CALL core_RecordEvent('Ticket', v_TicketID, p_AttendantID, p_Issued, NULL, p_StageID, NULL, 'PCN issued', p_Operation,
    NULL, NULL, NULL, p_Notes, v_EventID);
  -- The photos sent with it are the ticket's photographs (tbl_ObjectAttachment, db/20_events.sql), of its issue event.
  INSERT INTO tbl_ObjectAttachment (nv_ObjectType, int_ObjectID, int_EventID, nv_AttachmentType, nv_OriginalFileName,
    bin_Attachment, int_AttendantID)
    SELECT 'Ticket', v_TicketID, v_EventID, 'P', f, b, p_AttendantID FROM (SELECT p_FileName1 f, p_Attachment1 b UNION ALL
      SELECT p_FileName2, p_Attachment2 UNION ALL SELECT p_FileName3, p_Attachment3 UNION ALL SELECT p_FileName4, p_Attachment4) a
    WHERE b IS NOT NULL;
  SELECT 'PCN added successfully.' AS strResult, v_TicketID AS intTicketId;
END //

CREATE PROCEDURE GTKT_SP_TICKET(p_Operation VARCHAR(100), p_intOrganisationID INT, p_intStageID INT,
  p_strWarningNoticeNumber VARCHAR(20), p_strTicketNumber VARCHAR(20), p_dtDateandTimeIssued DATETIME, p_intAttendantID INT,
  p_strReg VARCHAR(20), p_strMake VARCHAR(50), p_strModel VARCHAR(50), p_strColour VARCHAR(20), p_strHandheldID VARCHAR(50),
  p_strType VARCHAR(50), p_strNotes TEXT, p_intContraventionID INT, p_intTaxTypeID INT, p_strTaxNumber VARCHAR(20),
  p_strAffixedVehicle VARCHAR(100), p_strValvePosition VARCHAR(50), p_strBitValues VARCHAR(8), p_intLocationID INT,
  p_intEZoneId INT, p_strVehicleOwnerName VARCHAR(100), p_strVehicleOwnerAddr1 VARCHAR(100), p_strVehicleOwnerAddr2 VARCHAR(100),
  p_strVehicleOwnerAddr3 VARCHAR(100), p_strVehicleOwnerAddr4 VARCHAR(100), p_strVehicleOwnerAddr5 VARCHAR(100),
  p_strVehicleOwnerPostCode VARCHAR(100), p_strVehicleOwnerCountry VARCHAR(100), p_intUserAssignedTo INT, p_intPriority INT,
  p_dtDiscExpiry DATETIME, p_strSpecialIndicator VARCHAR(50), p_dtObservedFrom DATETIME, p_intObservedMinutes INT,
  p_dtTaxExpirationDate DATETIME, p_boolTaxDisplayed BIT, p_strPnDSerialNumber VARCHAR(100), p_dtPnDStartDateTime DATETIME,
  p_dtPnDEndDateTime DATETIME, p_monPnDAmount DECIMAL(19,4), p_strDBSerialNumber VARCHAR(100), p_dtDBExpiryDateTime DATETIME,
  p_bin_Attachment1 LONGBLOB, p_nv_OriginalFileName1 VARCHAR(500), p_bin_Attachment2 LONGBLOB, p_nv_OriginalFileName2 VARCHAR(500),
  p_bin_Attachment3 LONGBLOB, p_nv_OriginalFileName3 VARCHAR(500), p_bin_Attachment4 LONGBLOB, p_nv_OriginalFileName4 VARCHAR(500),
  p_str_PlateCountry VARCHAR(100), p_str_PlateCategory VARCHAR(100), p_str_Platetype VARCHAR(100), p_nvLocaleId VARCHAR(10),
  p_intVehiclePlateCountryID INT, p_intVehiclePlateCategoryID INT, p_intVehiclePlateTypeID INT)
BEGIN
  CALL tkt_AddTicket(p_Operation, p_intOrganisationID, p_intStageID, p_strWarningNoticeNumber, p_strTicketNumber,
    p_dtDateandTimeIssued, p_intAttendantID, p_strReg, p_strMake, p_strModel, p_strColour, p_strHandheldID, p_strType, p_strNotes,
    p_intContraventionID, p_intTaxTypeID, p_strTaxNumber, p_strAffixedVehicle, p_strValvePosition, p_strBitValues, p_intLocationID,
    p_intEZoneId, p_strVehicleOwnerName, p_strVehicleOwnerAddr1, p_strVehicleOwnerAddr2, p_strVehicleOwnerAddr3,
    p_strVehicleOwnerAddr4, p_strVehicleOwnerAddr5, p_strVehicleOwnerPostCode, p_strVehicleOwnerCountry, p_intUserAssignedTo,
    p_intPriority, p_dtDiscExpiry, p_strSpecialIndicator, p_dtObservedFrom, p_intObservedMinutes, p_dtTaxExpirationDate,
    p_boolTaxDisplayed, p_strPnDSerialNumber, p_dtPnDStartDateTime, p_dtPnDEndDateTime, p_monPnDAmount, p_strDBSerialNumber,
    p_dtDBExpiryDateTime, p_bin_Attachment1, p_nv_OriginalFileName1, p_bin_Attachment2, p_nv_OriginalFileName2,
    p_bin_Attachment3, p_nv_OriginalFileName3, p_bin_Attachment4, p_nv_OriginalFileName4, NULL, NULL,
    p_str_PlateCountry, p_str_PlateCategory, p_str_Platetype, p_nvLocaleId, p_intVehiclePlateCountryID,
    p_intVehiclePlateCategoryID, p_intVehiclePlateTypeID);
END //

-- A citation from the evidence-pack reader: as GTKT_SP_TICKET, with the contravention cost and the XML data.
CREATE PROCEDURE GTKT_SP_TicketEPReader(p_Operation VARCHAR(100), p_intOrganisationID INT, p_intStageID INT,
  p_strWarningNoticeNumber VARCHAR(20), p_strTicketNumber VARCHAR(20), p_dtDateandTimeIssued DATETIME, p_intAttendantID INT,
  p_strReg VARCHAR(20), p_strMake VARCHAR(50), p_strModel VARCHAR(50), p_strColour VARCHAR(20), p_strHandheldID VARCHAR(50),
  p_strType VARCHAR(50), p_strNotes TEXT, p_intContraventionID INT, p_intTaxTypeID INT, p_strTaxNumber VARCHAR(20),
  p_strAffixedVehicle VARCHAR(100), p_strValvePosition VARCHAR(50), p_strBitValues VARCHAR(8), p_intLocationID INT,
  p_intEZoneId INT, p_strVehicleOwnerName VARCHAR(100), p_strVehicleOwnerAddr1 VARCHAR(100), p_strVehicleOwnerAddr2 VARCHAR(100),
  p_strVehicleOwnerAddr3 VARCHAR(100), p_strVehicleOwnerAddr4 VARCHAR(100), p_strVehicleOwnerAddr5 VARCHAR(100),
  p_strVehicleOwnerPostCode VARCHAR(100), p_strVehicleOwnerCountry VARCHAR(100), p_intUserAssignedTo INT, p_intPriority INT,
  p_dtDiscExpiry DATETIME, p_strSpecialIndicator VARCHAR(50), p_dtObservedFrom DATETIME, p_intObservedMinutes INT,
  p_dtTaxExpirationDate DATETIME, p_boolTaxDisplayed BIT, p_strPnDSerialNumber VARCHAR(100), p_dtPnDStartDateTime DATETIME,
  p_dtPnDEndDateTime DATETIME, p_monPnDAmount DECIMAL(19,4), p_strDBSerialNumber VARCHAR(100), p_dtDBExpiryDateTime DATETIME,
  p_bin_Attachment1 LONGBLOB, p_nv_OriginalFileName1 VARCHAR(500), p_bin_Attachment2 LONGBLOB, p_nv_OriginalFileName2 VARCHAR(500),
  p_bin_Attachment3 LONGBLOB, p_nv_OriginalFileName3 VARCHAR(500), p_bin_Attachment4 LONGBLOB, p_nv_OriginalFileName4 VARCHAR(500),
  p_mon_EPContraventionCost DECIMAL(19,4), p_str_XMLData TEXT,
  p_str_PlateCountry VARCHAR(100), p_str_PlateCategory VARCHAR(100), p_str_Platetype VARCHAR(100), p_nvLocaleId VARCHAR(10),
  p_intVehiclePlateCountryID INT, p_intVehiclePlateCategoryID INT, p_intVehiclePlateTypeID INT)
BEGIN
  CALL tkt_AddTicket(p_Operation, p_intOrganisationID, p_intStageID, p_strWarningNoticeNumber, p_strTicketNumber,
    p_dtDateandTimeIssued, p_intAttendantID, p_strReg, p_strMake, p_strModel, p_strColour, p_strHandheldID, p_strType, p_strNotes,
    p_intContraventionID, p_intTaxTypeID, p_strTaxNumber, p_strAffixedVehicle, p_strValvePosition, p_strBitValues, p_intLocationID,
    p_intEZoneId, p_strVehicleOwnerName, p_strVehicleOwnerAddr1, p_strVehicleOwnerAddr2, p_strVehicleOwnerAddr3,
    p_strVehicleOwnerAddr4, p_strVehicleOwnerAddr5, p_strVehicleOwnerPostCode, p_strVehicleOwnerCountry, p_intUserAssignedTo,
    p_intPriority, p_dtDiscExpiry, p_strSpecialIndicator, p_dtObservedFrom, p_intObservedMinutes, p_dtTaxExpirationDate,
    p_boolTaxDisplayed, p_strPnDSerialNumber, p_dtPnDStartDateTime, p_dtPnDEndDateTime, p_monPnDAmount, p_strDBSerialNumber,
    p_dtDBExpiryDateTime, p_bin_Attachment1, p_nv_OriginalFileName1, p_bin_Attachment2, p_nv_OriginalFileName2,
    p_bin_Attachment3, p_nv_OriginalFileName3, p_bin_Attachment4, p_nv_OriginalFileName4, p_mon_EPContraventionCost, p_str_XMLData,
    p_str_PlateCountry, p_str_PlateCategory, p_str_Platetype, p_nvLocaleId, p_intVehiclePlateCountryID,
    p_intVehiclePlateCategoryID, p_intVehiclePlateTypeID);
END //

-- Adds (or, with p_intContactIdUpdate, changes) a contact of a ticket. 001: the ticket is cancelled;
-- 002: it is at a finish stage.
CREATE PROCEDURE GTKT_SP_AddAddress(p_intAttendantID INT, p_intTicketId INT, p_intContactCategoryID INT, p_nvSalutation VARCHAR(10),
  p_nvFirstName VARCHAR(100), p_nvSurName VARCHAR(100), p_nvAddressLine1 VARCHAR(100), p_nvAddressLine2 VARCHAR(100),
  p_nvAddressLine3 VARCHAR(100), p_nvAddressLine4 VARCHAR(100), p_nvAddressLine5 VARCHAR(100), p_nvPostCode VARCHAR(100),
  p_nvCountry VARCHAR(100), p_nvEmail VARCHAR(100), p_nvPhoneNo VARCHAR(50), p_nvmobileNo VARCHAR(50), p_nvComment VARCHAR(100),
  p_strNotes TEXT, p_nv_BusinessName VARCHAR(100), p_nv_HouseNumberName VARCHAR(100), p_nv_StreetName VARCHAR(100),
  p_nv_FlatNumberName VARCHAR(100), p_nv_FlatAptType VARCHAR(100), p_int_SourceType INT, p_nvLocaleID VARCHAR(10),
  p_intContactIdUpdate INT, p_intOrganizationId INT, p_nvLanguage VARCHAR(100))
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_ContactID BIGINT;
  DECLARE v_EventID BIGINT;
  SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_intTicketId;
  CALL tkt_Check(p_intTicketId, v_Stage, '001', '001', '002');
  CALL tkt_SaveContact('Ticket', p_intTicketId, p_intContactIdUpdate, p_intContactCategoryID,
    CONCAT_WS(' ', NULLIF(p_nvFirstName, ''), NULLIF(p_nvSurName, '')), p_nvSalutation, p_nvFirstName, p_nvSurName,
    p_nvAddressLine1, p_nvAddressLine2, p_nvAddressLine3, p_nvAddressLine4, p_nvAddressLine5, p_nvPostCode, p_nvCountry,
    p_nvEmail, p_nvPhoneNo, p_nvmobileNo, p_nvComment, p_nv_BusinessName, p_nv_HouseNumberName, p_nv_StreetName,
    p_nv_FlatNumberName, p_nv_FlatAptType, p_nvLanguage, p_intAttendantID, v_ContactID);
  CALL core_RecordEvent('Ticket', p_intTicketId, p_intAttendantID, NULL, v_Stage, v_Stage, NULL, 'Contact saved', NULL,
    NULL, NULL, NULL, p_strNotes, v_EventID);
  SELECT 'Contact saved successfully.';
END //

-- The same for a scratch card (source type 14).
CREATE PROCEDURE GTKT_SP_AddAddressforScratchCard(p_intAttendantID INT, p_intTicketId INT, p_intContactCategoryID INT,
  p_nvSalutation VARCHAR(10), p_nvFirstName VARCHAR(100), p_nvSurName VARCHAR(100), p_nvAddressLine1 VARCHAR(100),
  p_nvAddressLine2 VARCHAR(100), p_nvAddressLine3 VARCHAR(100), p_nvAddressLine4 VARCHAR(100), p_nvAddressLine5 VARCHAR(100),
  p_nvPostCode VARCHAR(100), p_nvCountry VARCHAR(100), p_nvEmail VARCHAR(100), p_nvPhoneNo VARCHAR(50), p_nvmobileNo VARCHAR(50),
  p_nvComment VARCHAR(100), p_strNotes TEXT, p_nv_BusinessName VARCHAR(100), p_nv_HouseNumberName VARCHAR(100),
  p_nv_StreetName VARCHAR(100), p_nv_FlatNumberName VARCHAR(100), p_nv_FlatAptType VARCHAR(100), p_int_SourceType INT,
  p_nvLocaleID VARCHAR(10), p_intContactIdUpdate INT, p_intOrganizationId INT, p_nvLanguage VARCHAR(100))
BEGIN
  DECLARE v_ContactID BIGINT;
  DECLARE v_EventID BIGINT;
  CALL tkt_SaveContact('ScratchCard', p_intTicketId, p_intContactIdUpdate, p_intContactCategoryID,
    CONCAT_WS(' ', NULLIF(p_nvFirstName, ''), NULLIF(p_nvSurName, '')), p_nvSalutation, p_nvFirstName, p_nvSurName,
    p_nvAddressLine1, p_nvAddressLine2, p_nvAddressLine3, p_nvAddressLine4, p_nvAddressLine5, p_nvPostCode, p_nvCountry,
    p_nvEmail, p_nvPhoneNo, p_nvmobileNo, p_nvComment, p_nv_BusinessName, p_nv_HouseNumberName, p_nv_StreetName,
    p_nv_FlatNumberName, p_nv_FlatAptType, p_nvLanguage, p_intAttendantID, v_ContactID);
  CALL core_RecordEvent('ScratchCard', p_intTicketId, p_intAttendantID, NULL, NULL, NULL, NULL, 'Contact saved', NULL,
    NULL, NULL, NULL, p_strNotes, v_EventID);
  SELECT 'Contact saved successfully.';
END //

-- An organisation's contact book: strOperation 'Add' or 'Update'. The caller shows any error text as it is.
CREATE PROCEDURE GTKT_SP_AddUpdateContact(p_strOperation VARCHAR(100), p_intOrganisationID INT, p_intContactID INT,
  p_int_ContactCategoryID INT, p_nv_ContactName VARCHAR(100), p_nv_ContactAddress1 VARCHAR(100), p_nv_ContactAddress2 VARCHAR(100),
  p_nv_ContactAddress3 VARCHAR(100), p_nv_ContactAddress4 VARCHAR(100), p_nv_ContactAddress5 VARCHAR(100),
  p_nv_ContactPostCode VARCHAR(100), p_nv_ContactCountry VARCHAR(100), p_nv_ContactTelephoneNumber VARCHAR(100),
  p_intAttendantID INT, p_intStageID INT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_ContactID BIGINT;
  IF p_strOperation = 'Update' AND NOT EXISTS (SELECT 1 FROM tbl_Contact WHERE int_ContactID = p_intContactID
      AND nv_ObjectType = 'Organisation' AND int_ObjectID = p_intOrganisationID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The contact does not exist.';
  END IF;
  CALL tkt_SaveContact('Organisation', p_intOrganisationID, IF(p_strOperation = 'Update', p_intContactID, NULL),
    p_int_ContactCategoryID, p_nv_ContactName, NULL, NULL, NULL, p_nv_ContactAddress1, p_nv_ContactAddress2, p_nv_ContactAddress3,
    p_nv_ContactAddress4, p_nv_ContactAddress5, p_nv_ContactPostCode, p_nv_ContactCountry, NULL, p_nv_ContactTelephoneNumber,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, p_intAttendantID, v_ContactID);
  SELECT IF(p_strOperation = 'Update', 'Contact updated successfully.', 'Contact added successfully.');
END //

-- Extends the time before the next stage. 001: cancelled or moved; 002: the assignee is not an active user.
CREATE PROCEDURE GTKT_SP_AllowAdditionalDays(p_int_TicketID BIGINT, p_dt_NextStageDate DATETIME, p_ntxt_Notes TEXT,
  p_int_AttendantID INT, p_dt_EventDateTime DATETIME, p_int_StageID INT, p_int_NoOfDays INT, p_nv_NextStageDate VARCHAR(50),
  p_int_ReasonID INT, p_int_AssignedTo INT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Date DATETIME;
  CALL core_CheckStage('Ticket', p_int_TicketID, p_int_StageID);
  IF p_int_AssignedTo IS NOT NULL AND NOT EXISTS (SELECT 1 FROM tbl_Attendant WHERE int_AttendantID = p_int_AssignedTo AND bit_Active = 1) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  SELECT DATE_ADD(COALESCE(p_dt_NextStageDate, dt_NextStageDate, NOW()), INTERVAL COALESCE(p_int_NoOfDays, 0) DAY) INTO v_Date
    FROM tbl_Ticket WHERE int_TicketID = p_int_TicketID;
  CALL core_Action('Ticket', p_int_TicketID, p_int_StageID, NULL, p_int_AttendantID, p_dt_EventDateTime, p_ntxt_Notes,
    p_int_ReasonID, 'Additional days allowed', CONCAT(COALESCE(p_int_NoOfDays, 0), ' days'), NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Ticket SET dt_NextStageDate = v_Date, int_AssignedTo = COALESCE(p_int_AssignedTo, int_AssignedTo)
  WHERE int_TicketID = p_int_TicketID;
  SELECT CONCAT('Additional days allowed. Next stage date: ', DATE_FORMAT(v_Date, '%d/%m/%Y'), '.');
END //

-- Assigns a ticket to a user. 001: cancelled or closed; 002: moved to another stage; 003: no such active user.
CREATE PROCEDURE GTKT_SP_AssignGeneric(p_intTicketId INT, p_intOperationID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intUserAssignedTo INT, p_intStageId INT, p_intReasonId INT, p_intSourceType INT, p_bitPayment BIT, p_pintEventDescID INT,
  p_pintEventTypeID INT, p_pstrDescCol TEXT, p_pstrStatus VARCHAR(50), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Check(p_intTicketId, p_intStageId, '001', '002', '001');
  IF NOT EXISTS (SELECT 1 FROM tbl_Attendant WHERE int_AttendantID = p_intUserAssignedTo AND bit_Active = 1) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  UPDATE tbl_Ticket SET int_AssignedTo = p_intUserAssignedTo WHERE int_TicketID = p_intTicketId;
  CALL core_Action('Ticket', p_intTicketId, p_intStageId, NULL, p_intAttendantID, NULL, p_strNotes, p_intReasonId,
    COALESCE(p_pstrStatus, 'Assigned'), p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  SELECT 'Assigned successfully.';
END //

-- Takes a ticket off its user. 001: cancelled or closed; 002: moved to another stage; 003: not assigned.
CREATE PROCEDURE GTKT_SP_UnassignGeneric(p_intTicketId INT, p_intOperationID INT, p_intAttendantID INT, p_strNotes TEXT,
  p_intStageId INT, p_intReasonId INT, p_intSourceType INT, p_bitPayment BIT, p_pintEventDescID INT, p_pintEventTypeID INT,
  p_pstrDescCol TEXT, p_pstrStatus VARCHAR(50), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Check(p_intTicketId, p_intStageId, '001', '002', '001');
  IF (SELECT int_AssignedTo FROM tbl_Ticket WHERE int_TicketID = p_intTicketId) IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  UPDATE tbl_Ticket SET int_AssignedTo = NULL WHERE int_TicketID = p_intTicketId;
  CALL core_Action('Ticket', p_intTicketId, p_intStageId, NULL, p_intAttendantID, NULL, p_strNotes, p_intReasonId,
    COALESCE(p_pstrStatus, 'Unassigned'), p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  SELECT 'Unassigned successfully.';
END //

-- Cancels a ticket (to stage 108). 001: already cancelled; 002: moved; 100: cancelling not allowed from its stage.
CREATE PROCEDURE GTKT_SP_CancelTicket(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT, p_intReasonID INT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_nvDesc VARCHAR(200), p_nvStatus VARCHAR(100), p_intEventType INT,
  p_intEventDesc INT, p_bitPayment BIT, p_isBulkAction BIT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketId, p_intStageId, 108, '001', '002', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, COALESCE(p_nvStatus, 'Cancelled'), p_nvDesc, v_EventID);
  UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = p_intTicketId;
  SELECT 'PCN cancelled successfully.';
END //

-- Cancels a ticket and sends the driver a letter (to stage 110); the driver's address is kept. Codes as cancel.
CREATE PROCEDURE GTKT_SP_CancelAndSendLetter(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT, p_intCancelReasonId INT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_nvDriverName VARCHAR(200), p_nvDriverAddress1 VARCHAR(200),
  p_nvDriverAddress2 VARCHAR(200), p_nvDriverAddress3 VARCHAR(200), p_nvDriverAddress4 VARCHAR(200),
  p_nvDriverAddress5 VARCHAR(200), p_nvDriverPostcode VARCHAR(200), p_nvDriverCountry VARCHAR(200), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketId, p_intStageId, 110, '001', '002', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intCancelReasonId, 'Cancelled, letter sent', NULL, v_EventID);
  UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE int_TicketID = p_intTicketId;
  CALL tkt_SetAddress(p_intTicketId, 2, p_nvDriverName, p_nvDriverAddress1, p_nvDriverAddress2, p_nvDriverAddress3,
    p_nvDriverAddress4, p_nvDriverAddress5, p_nvDriverPostcode, p_nvDriverCountry, p_intAttendantID);
  SELECT 'PCN cancelled and letter sent.';
END //

-- The owner's new name and address; a new notice to owner follows (stage 101). 002: cancelled; 001: moved;
-- 100: notice to owner not allowed from its stage.
CREATE PROCEDURE GTKT_SP_ChangeOwnerAddress(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT, p_dtEventDateTime DATETIME,
  p_intStageId INT, p_intReasonId INT, p_strNewName VARCHAR(200), p_strNewAddress1 VARCHAR(200), p_strNewAddress2 VARCHAR(200),
  p_strNewAddress3 VARCHAR(200), p_strNewAddress4 VARCHAR(200), p_strNewAddress5 VARCHAR(200), p_strNewPostcode VARCHAR(200),
  p_strNewCountry VARCHAR(200), p_strOldDetails VARCHAR(1600), p_intOperationID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketId, p_intStageId, 101, '002', '001', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonId, 'Owner address changed', p_strOldDetails, v_EventID);
  CALL tkt_SetAddress(p_intTicketId, 1, p_strNewName, p_strNewAddress1, p_strNewAddress2, p_strNewAddress3, p_strNewAddress4,
    p_strNewAddress5, p_strNewPostcode, p_strNewCountry, p_intAttendantID);
  SELECT 'Owner address changed successfully.';
END //

-- The driver's (correspondence) name and address. 002: cancelled; 001: moved.
CREATE PROCEDURE GTKT_SP_ChangeDriverOrCorrespondenceAddress(p_intTicketId INT, p_intAttendantID INT, p_strNotes TEXT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_intReasonId INT, p_strNewName VARCHAR(200), p_strNewAddress1 VARCHAR(200),
  p_strNewAddress2 VARCHAR(200), p_strNewAddress3 VARCHAR(200), p_strNewAddress4 VARCHAR(200), p_strNewAddress5 VARCHAR(200),
  p_strNewPostcode VARCHAR(200), p_strNewCountry VARCHAR(200), p_strOldDetails VARCHAR(1600), p_strXMLAdditionalInfo TEXT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketId, p_intStageId, NULL, '002', '001', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonId, 'Driver address changed', p_strOldDetails, v_EventID);
  CALL tkt_SetAddress(p_intTicketId, 2, p_strNewName, p_strNewAddress1, p_strNewAddress2, p_strNewAddress3, p_strNewAddress4,
    p_strNewAddress5, p_strNewPostcode, p_strNewCountry, p_intAttendantID);
  SELECT 'Driver address changed successfully.';
END //

-- Pre-TMA steps of an unpaid ticket, each to its stage. 001: cancelled; 002: moved; 100: stage not allowed next.
CREATE PROCEDURE GTKT_SP_DebtRegistrationConfirmed(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvDesc VARCHAR(200), p_nvStatus VARCHAR(100),
  p_intEventType INT, p_intEventDesc INT, p_bitPayment BIT, p_isBulkAction BIT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketID, p_intStageID, 104, '001', '002', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, COALESCE(p_nvStatus, 'Debt registered'), p_nvDesc, v_EventID);
  SELECT 'Debt registration confirmed.';
END //

CREATE PROCEDURE GTKT_SP_WarrantRequestConfirmed(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvDesc VARCHAR(200), p_nvStatus VARCHAR(100),
  p_intEventType INT, p_intEventDesc INT, p_bitPayment BIT, p_isBulkAction BIT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketID, p_intStageID, 111, '001', '002', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, COALESCE(p_nvStatus, 'Warrant request confirmed'), p_nvDesc, v_EventID);
  SELECT 'Warrant request confirmed.';
END //

CREATE PROCEDURE GTKT_SP_WarrantIssuedBailiffInstr(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT, p_intBailiffID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketID, p_intStageID, 106, '001', '002', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'Warrant issued, bailiff instructed', NULL, v_EventID);
  UPDATE tbl_Ticket SET int_BailiffID = p_intBailiffID WHERE int_TicketID = p_intTicketID;
  SELECT 'Warrant issued and bailiff instructed.';
END //

CREATE PROCEDURE GTKT_SP_ResubmitToLicensingAuthority(p_intAttendantID INT, p_intTicketID INT, p_intUserAssignedTo INT,
  p_intStageID INT, p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketID, p_intStageID, 102, '001', '002', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'Resubmitted to licensing authority', NULL, v_EventID);
  UPDATE tbl_Ticket SET int_AssignedTo = COALESCE(p_intUserAssignedTo, int_AssignedTo) WHERE int_TicketID = p_intTicketID;
  SELECT 'Resubmitted to the licensing authority.';
END //

-- Back to notice to owner (101) with the owner's details and an additional charge.
CREATE PROCEDURE GTKT_SP_ReturnToNTO(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT, p_dtEventDateTime DATETIME,
  p_nvOwnerName VARCHAR(100), p_nvOwnerAddress1 VARCHAR(100), p_nvOwnerAddress2 VARCHAR(100), p_nvOwnerAddress3 VARCHAR(100),
  p_nvOwnerAddress4 VARCHAR(100), p_nvOwnerAddress5 VARCHAR(100), p_nvOwnerPostCode VARCHAR(100), p_nvOwnerCountry VARCHAR(100),
  p_strNotes TEXT, p_intReasonID INT, p_monAdditionalCharge DECIMAL(19,4))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketID, p_intStageID, 101, '001', '002', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'Returned to notice to owner', NULL, v_EventID);
  UPDATE tbl_Ticket SET mon_Amount = mon_Amount + COALESCE(p_monAdditionalCharge, 0),
    mon_Balance = mon_Balance + COALESCE(p_monAdditionalCharge, 0) WHERE int_TicketID = p_intTicketID;
  CALL tkt_SetAddress(p_intTicketID, 1, p_nvOwnerName, p_nvOwnerAddress1, p_nvOwnerAddress2, p_nvOwnerAddress3,
    p_nvOwnerAddress4, p_nvOwnerAddress5, p_nvOwnerPostCode, p_nvOwnerCountry, p_intAttendantID);
  SELECT 'PCN returned to notice to owner.';
END //

-- Write-off (bad debt, stage 107). 001: cancelled; 002: moved or at a finish stage; 100: not allowed next.
CREATE PROCEDURE GTKT_SP_MarkBadDebt(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT, p_dtEventDateTime DATETIME,
  p_strNotes TEXT, p_intReasonID INT, p_intUserAssignedTo INT, p_monAmountOwned VARCHAR(20), p_monAmountPaid VARCHAR(20),
  p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketID, p_intStageID, 107, '001', '002', '002', p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'Written off', CONCAT('Owed ', COALESCE(p_monAmountOwned, ''), ', paid ', COALESCE(p_monAmountPaid, '')), v_EventID);
  UPDATE tbl_Ticket SET dt_WriteOffDate = COALESCE(p_dtEventDateTime, NOW()),
    int_AssignedTo = COALESCE(p_intUserAssignedTo, int_AssignedTo) WHERE int_TicketID = p_intTicketID;
  SELECT 'PCN written off.';
END //

-- Back from write-off to the stage it was written off from. 003: the new next stage date is before the one
-- the ticket had.
CREATE PROCEDURE GTKT_SP_ReturnFromBadDebt(p_intAttendantID INT, p_intTicketID INT, p_intStageID INT, p_dtEventDateTime DATETIME,
  p_strNotes TEXT, p_intReasonID INT, p_intUserAssignedTo INT, p_monAmountOwned VARCHAR(20), p_monAmountPaid VARCHAR(20),
  p_dtNextStageDate DATETIME, p_bitNextstateExpiry BIT)
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Previous INT;
  DECLARE v_NextDate DATETIME;
  CALL tkt_Check(p_intTicketID, p_intStageID, '001', '002', '002');
  SELECT COALESCE(int_PreviousStageID, 103), dt_NextStageDate INTO v_Previous, v_NextDate FROM tbl_Ticket WHERE int_TicketID = p_intTicketID;
  IF p_dtNextStageDate < v_NextDate THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  CALL core_Action('Ticket', p_intTicketID, p_intStageID, v_Previous, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, 'Returned from write-off', NULL, NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Ticket SET dt_NextStageDate = COALESCE(p_dtNextStageDate, dt_NextStageDate), dt_WriteOffDate = NULL,
    int_AssignedTo = COALESCE(p_intUserAssignedTo, int_AssignedTo) WHERE int_TicketID = p_intTicketID;
  SELECT 'PCN returned from write-off.';
END //

-- Closes a ticket (stage 109). 001: cancelled; 002: moved; 003: closing not allowed from its stage.
CREATE PROCEDURE GTKT_SP_FinishState(p_intAttendantID INT, p_intTicketID INT, p_intUserAssignedTo INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_dtNextStageDate DATETIME, p_dtCurrentDate DATETIME, p_strNotes TEXT, p_intReasonID INT,
  p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Check(p_intTicketID, p_intStageID, '001', '002', NULL);
  IF NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = p_intStageID AND int_NextStageID = 109) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  CALL core_Action('Ticket', p_intTicketID, p_intStageID, 109, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID,
    'Closed', NULL, NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Ticket SET int_AssignedTo = COALESCE(p_intUserAssignedTo, int_AssignedTo) WHERE int_TicketID = p_intTicketID;
  SELECT 'PCN closed.';
END //

-- Moves a ticket to stage p_intStageId. 001: cancelled; 002: that stage is not allowed next.
CREATE PROCEDURE GTKT_SP_MoveToOtherStage(p_intObjectID BIGINT, p_intAttendantID INT, p_strNotes TEXT, p_nvLocaleID VARCHAR(10),
  p_intStageId INT, p_intReasonId INT, p_intSourceType INT, p_pstrDescCol VARCHAR(200), p_pintEventDescID INT,
  p_pintEventTypeID INT, p_intOperationID INT, p_pstrStatus VARCHAR(50))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Stage INT;
  SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_intObjectID;
  CALL tkt_Check(p_intObjectID, v_Stage, '001', '001', NULL);
  IF NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = v_Stage AND int_NextStageID = p_intStageId) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL core_Action('Ticket', p_intObjectID, v_Stage, p_intStageId, p_intAttendantID, NULL, p_strNotes, p_intReasonId,
    COALESCE(p_pstrStatus, 'Moved'), p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  SELECT CONCAT('Moved to ', (SELECT nv_StageName FROM tbl_Stage WHERE int_StageID = p_intStageId), '.');
END //

-- Moves a ticket at p_intStageId to p_intNextStageID when p_bitSaveStageID (else the event stays at its stage), with an
-- optional next stage date and additional charge. A Code 12 charge (p_nvCode12Charge) sets the ticket's charge to that
-- amount, the balance changing by the same difference, which mon_AdjustedDifference keeps until p_bitClearAdjustCharge
-- takes it back. With p_bitCloseOnZeroBalance a balance come to 0 closes the ticket (109) instead.
-- 001: cancelled or moved; 002: the stage is not allowed next.
CREATE PROCEDURE GTKT_SP_SetPCNToAlternateStage(p_intAttendantID INT, p_int_TicketID BIGINT, p_intStageId INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonId INT, p_nvStatus VARCHAR(20), p_intEventTypeID INT,
  p_intEventDescID INT, p_intNextStageID INT, p_bitSaveStageID BIT, p_dtNextStageDate DATETIME, p_nvOperation VARCHAR(100),
  p_intOperationID INT, p_nv_MessageID VARCHAR(100), p_nv_LocaleID VARCHAR(20), p_mon_BalanceOutstanding DECIMAL(19,4),
  p_intContactID INT, p_monAdditionalCharge DECIMAL(19,4), p_bitClearAdjustCharge BIT, p_nvCode12Charge DECIMAL(19,4),
  p_bitCloseOnZeroBalance BIT, p_nvLocaleID VARCHAR(10), p_nvDesc VARCHAR(100))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Amount DECIMAL(19,4);
  DECLARE v_Balance DECIMAL(19,4);
  DECLARE v_Difference DECIMAL(19,4);
  DECLARE v_Adjusted INT;
  DECLARE v_Next INT DEFAULT IF(p_bitSaveStageID = 1, p_intNextStageID, NULL);
  CALL tkt_Check(p_int_TicketID, p_intStageId, '001', '001', NULL);
  SELECT mon_Amount, mon_Balance, mon_AdjustedDifference, bit_AdjustedCharge INTO v_Amount, v_Balance, v_Difference, v_Adjusted
    FROM tbl_Ticket WHERE int_TicketID = p_int_TicketID;
  IF p_bitClearAdjustCharge = 1 THEN
    SET v_Amount = v_Amount - v_Difference, v_Balance = v_Balance - v_Difference, v_Difference = 0, v_Adjusted = 0;
  END IF;
  IF p_nvCode12Charge IS NOT NULL THEN
    SET v_Balance = v_Balance + p_nvCode12Charge - v_Amount, v_Difference = v_Difference + p_nvCode12Charge - v_Amount,
      v_Amount = p_nvCode12Charge, v_Adjusted = 1;
  END IF;
  SET v_Amount = v_Amount + COALESCE(p_monAdditionalCharge, 0), v_Balance = v_Balance + COALESCE(p_monAdditionalCharge, 0);
  IF p_bitCloseOnZeroBalance = 1 AND v_Balance = 0 THEN
    SET v_Next = 109;
  END IF;
  IF v_Next IS NOT NULL AND NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = p_intStageId AND int_NextStageID = v_Next) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL core_Action('Ticket', p_int_TicketID, p_intStageId, v_Next, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonId, COALESCE(p_nvStatus, 'Stage set'), p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID, v_EventID);
  UPDATE tbl_Ticket SET dt_NextStageDate = COALESCE(p_dtNextStageDate, dt_NextStageDate), mon_Amount = v_Amount,
    mon_Balance = v_Balance, mon_AdjustedDifference = v_Difference, bit_AdjustedCharge = v_Adjusted
  WHERE int_TicketID = p_int_TicketID;
  SELECT CONCAT('PCN moved to ', (SELECT nv_StageName FROM tbl_Stage WHERE int_StageID = COALESCE(v_Next, p_intStageId)), '.');
END //

-- The state machine: a ticket whose stage's time is up moves to its stage's automatic next stage
-- (tbl_StageTimeout) with the charge added. Errors go back raw: 001 moved, 100 no next stage.
CREATE PROCEDURE GTKT_SP_StateMachineEngine(p_nv_Operation VARCHAR(50), p_int_TicketID BIGINT, p_int_StageID INT,
  p_dt_NextStageDate DATETIME, p_mon_AdditionalCharge DECIMAL(19,4), p_mon_AdditionalCharge_Ticket DECIMAL(19,4),
  p_mon_BalanceOutstanding DECIMAL(19,4), p_dt_EventDateTime DATETIME)
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Next INT;
  DECLARE v_Days INT;
  DECLARE v_Charge DECIMAL(19,4) DEFAULT COALESCE(p_mon_AdditionalCharge_Ticket, 0) + COALESCE(p_mon_AdditionalCharge, 0);
  SELECT int_AutoNextStageID, int_Days INTO v_Next, v_Days FROM tbl_StageTimeout WHERE int_StageID = p_int_StageID;
  CALL core_Action('Ticket', p_int_TicketID, p_int_StageID, COALESCE(v_Next, -1), NULL, p_dt_EventDateTime, NULL, NULL,
    'State changed', p_nv_Operation, NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Ticket SET mon_Amount = mon_Amount + v_Charge, mon_Balance = mon_Balance + v_Charge,
    dt_NextStageDate = COALESCE(p_dt_NextStageDate, DATE_ADD(COALESCE(p_dt_EventDateTime, NOW()), INTERVAL v_Days DAY))
  WHERE int_TicketID = p_int_TicketID;
END //

-- Puts a ticket on hold. 001: cancelled; 002: at a finish stage; 100: moved to another stage.
CREATE PROCEDURE GTKT_SP_PutTicketOnHold(p_intAttendantID INT, p_intTicketID BIGINT, p_intUserAssignedTo INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvLocaleID VARCHAR(10), p_bitLetterInHold BIT, p_DaysHold INT)
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Stage INT;
  SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_intTicketID;
  CALL tkt_Check(p_intTicketID, v_Stage, '001', '001', '002');
  CALL tkt_Check(p_intTicketID, p_intStageID, '001', '100', '002');
  CALL core_Action('Ticket', p_intTicketID, p_intStageID, NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID,
    'Put on hold', NULL, NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Ticket SET bit_OnHold = 1, int_AssignedTo = COALESCE(p_intUserAssignedTo, int_AssignedTo),
    dt_NextStageDate = IF(p_DaysHold IS NULL, dt_NextStageDate, DATE_ADD(COALESCE(p_dtEventDateTime, NOW()), INTERVAL p_DaysHold DAY))
  WHERE int_TicketID = p_intTicketID;
  SELECT 'PCN put on hold.';
END //

-- Takes the hold off. 001: cancelled; 002: at a finish stage; 100: moved; 003: not on hold.
CREATE PROCEDURE GTKT_SP_RemoveHoldFromTicket(p_intAttendantID INT, p_intTicketID INT, p_intUserAssignedTo INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_dtNextStageDate DATETIME, p_strNotes TEXT, p_intReasonID INT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Stage INT;
  SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_intTicketID;
  CALL tkt_Check(p_intTicketID, v_Stage, '001', '001', '002');
  CALL tkt_Check(p_intTicketID, p_intStageID, '001', '100', '002');
  IF (SELECT bit_OnHold FROM tbl_Ticket WHERE int_TicketID = p_intTicketID) = 0 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  CALL core_Action('Ticket', p_intTicketID, p_intStageID, NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID,
    'Hold removed', NULL, NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Ticket SET bit_OnHold = 0, int_AssignedTo = COALESCE(p_intUserAssignedTo, int_AssignedTo),
    dt_NextStageDate = COALESCE(p_dtNextStageDate, dt_NextStageDate) WHERE int_TicketID = p_intTicketID;
  SELECT 'Hold removed from PCN.';
END //

-- Re-issues the PCN (back to stage 100). 001: cancelled or moved; 002: paid; 003: part paid (balance is not
-- the amount); 100: not allowed from its stage.
CREATE PROCEDURE GTKT_SP_ReIssuePCN(p_intTicketID INT, p_intAttendantID INT, p_strNotes TEXT, p_intReasonID INT,
  p_dtEventDateTime DATETIME, p_intStageID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Paid INT;
  DECLARE v_Amount DECIMAL(19,4);
  DECLARE v_Balance DECIMAL(19,4);
  CALL core_CheckStage('Ticket', p_intTicketID, p_intStageID);
  SELECT bit_IsPaid, mon_Amount, mon_Balance INTO v_Paid, v_Amount, v_Balance FROM tbl_Ticket WHERE int_TicketID = p_intTicketID;
  IF v_Paid = 1 OR (v_Amount > 0 AND v_Balance <= 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  IF v_Balance <> v_Amount THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  CALL core_Action('Ticket', p_intTicketID, p_intStageID, 100, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID,
    'PCN re-issued', NULL, NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Ticket SET dt_Issued = COALESCE(p_dtEventDateTime, NOW()) WHERE int_TicketID = p_intTicketID;
  SELECT 'PCN re-issued.';
END //

-- Restarts the current stage's clock; the answer gives the next stage date in the .NET format p_nvReturnDateFormat (its
-- dd, MM and yyyy; dd/MM/yyyy when none is sent). 001: cancelled; 002: moved.
CREATE PROCEDURE GTKT_SP_RestartState(p_intTicketId BIGINT, p_intAttendantID INT, p_strNotes TEXT, p_dtEventDateTime DATETIME,
  p_nvStateName VARCHAR(100), p_dtNextStateDate DATETIME, p_intStageId INT, p_nvReturnDateFormat VARCHAR(50), p_intReasonId INT,
  p_intUserAssignedTo INT, p_nvLocaleID VARCHAR(50))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL tkt_Act(p_intTicketId, p_intStageId, NULL, '001', '002', NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonId, 'State restarted', p_nvStateName, v_EventID);
  UPDATE tbl_Ticket SET dt_NextStageDate = p_dtNextStateDate, int_AssignedTo = COALESCE(p_intUserAssignedTo, int_AssignedTo)
  WHERE int_TicketID = p_intTicketId;
  SELECT CONCAT('State restarted. Next stage date: ', DATE_FORMAT(p_dtNextStateDate, REPLACE(REPLACE(REPLACE(
    COALESCE(NULLIF(p_nvReturnDateFormat, ''), 'dd/MM/yyyy'), 'yyyy', '%Y'), 'MM', '%m'), 'dd', '%d')), '.');
END //

-- The keeper's details from the licensing authority. 003: no such ticket.
CREATE PROCEDURE GTKT_SP_NVDFEvent(p_intTicketID INT, p_intStageId INT, p_intOrganizationId INT, p_intAttendantID INT,
  p_nv_VehicleOwnerName VARCHAR(100), p_nv_VehicleOwnerAddr1 VARCHAR(100), p_nv_VehicleOwnerAddr2 VARCHAR(100),
  p_nv_VehicleOwnerAddr3 VARCHAR(100), p_nv_VehicleOwnerAddr4 VARCHAR(100), p_nv_VehicleOwnerAddr5 VARCHAR(100),
  p_nv_VehicleOwnerCountry VARCHAR(100), p_nv_VehicleOwnerPostCode VARCHAR(100), p_nv_LAMake VARCHAR(100), p_nv_LAModel VARCHAR(100))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Stage INT;
  SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_intTicketID;
  IF v_Stage IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  UPDATE tbl_Ticket SET nv_LAMake = p_nv_LAMake, nv_LAModel = p_nv_LAModel WHERE int_TicketID = p_intTicketID;
  CALL tkt_SetAddress(p_intTicketID, 1, p_nv_VehicleOwnerName, p_nv_VehicleOwnerAddr1, p_nv_VehicleOwnerAddr2,
    p_nv_VehicleOwnerAddr3, p_nv_VehicleOwnerAddr4, p_nv_VehicleOwnerAddr5, p_nv_VehicleOwnerPostCode, p_nv_VehicleOwnerCountry,
    p_intAttendantID);
  CALL core_RecordEvent('Ticket', p_intTicketID, p_intAttendantID, NULL, v_Stage, v_Stage, NULL, 'Keeper details received',
    NULL, NULL, NULL, NULL, NULL, v_EventID);
  SELECT 'Keeper details recorded.';
END //

-- Proof of ownership or identity shown for a ticket at stage p_intNextStage. 001: cancelled; 002: at a finish
-- stage; 100: moved to another stage.
CREATE PROCEDURE GTKT_SP_ProofOfOwnership(p_intTicketID INT, p_isOwner VARCHAR(10), p_nvDesc VARCHAR(1000), p_nvStatus VARCHAR(200),
  p_intEventType INT, p_intEventDesc INT, p_intReasonType INT, p_intClampRemStage INT, p_intNextStage INT, p_bitSaveStage BIT,
  p_bitPayment BIT, p_intAttendantID INT, p_nvLocaleID VARCHAR(10), p_intProofOfVehicleOwnership INT,
  p_intProofOfIdentityOwner INT, p_intProofOfIdentityNonOwner VARCHAR(100), p_nvProofOfIdentityNonOwnerOther VARCHAR(400),
  p_ntxt_TextDesc TEXT)
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Stage INT;
  SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_intTicketID;
  CALL tkt_Check(p_intTicketID, v_Stage, '001', '001', '002');
  CALL tkt_Check(p_intTicketID, p_intNextStage, '001', '100', '002');
  CALL core_Action('Ticket', p_intTicketID, p_intNextStage, NULL, p_intAttendantID, NULL, p_ntxt_TextDesc, p_intReasonType,
    COALESCE(p_nvStatus, 'Proof of ownership'), p_nvDesc, p_intEventType, p_intEventDesc, NULL, v_EventID);
  INSERT INTO tbl_ProofOfOwnership (int_TicketID, int_EventID, bit_IsOwner, int_ProofOfVehicleOwnership, int_ProofOfIdentityOwner,
    nv_ProofOfIdentityNonOwner, nv_ProofOfIdentityNonOwnerOther, nt_TextDesc)
  VALUES (p_intTicketID, v_EventID, p_isOwner IN ('True', '1', 'true'), p_intProofOfVehicleOwnership, p_intProofOfIdentityOwner,
    p_intProofOfIdentityNonOwner, p_nvProofOfIdentityNonOwnerOther, p_ntxt_TextDesc);
  SELECT 'Proof of ownership recorded.';
END //

-- Edits a ticket: 'editTicketTopPane' (numbers, registration, assignee), 'editTicketDetails' (tax, refund,
-- write-off, driver, case), 'editTicketOverview' (vehicle, place, offence, handheld, charges, owner) or 'editTicket'
-- (all). 001: another ticket has the PCN or warning notice number, or (overview) the handheld is not known;
-- 002: no such ticket or it is cancelled. With no operation there is nothing to edit.
CREATE PROCEDURE GTKT_SP_EditTicket(p_strOperation VARCHAR(100), p_int_TicketID BIGINT, p_nv_WarningNoticeNumber VARCHAR(20),
  p_nv_TicketNumber VARCHAR(20), p_nv_Reg VARCHAR(20), p_int_UserAssignedTo INT, p_int_OrganisationID INT, p_nv_Make VARCHAR(50),
  p_nv_Model VARCHAR(50), p_nv_Colour VARCHAR(20), p_int_AttendantID INT, p_int_LocationID INT, p_int_ContraventionID INT,
  p_nv_SpecialIndicator VARCHAR(50), p_int_Priority INT, p_dt_DateandTimeIssued DATETIME, p_nv_BitValues VARCHAR(8),
  p_nv_ValvePosition VARCHAR(50), p_nv_AffixedVehicle VARCHAR(50), p_dt_ObservedFrom DATETIME, p_int_ObservedMinutes INT,
  p_dt_TaxExpireDate DATETIME, p_int_TaxTypeID INT, p_nv_TaxNumber VARCHAR(20), p_ntxt_Notes TEXT, p_nv_Type VARCHAR(50),
  p_strPnDSerialNumber VARCHAR(100), p_dtPnDStartDateTime DATETIME, p_dtPnDEndDateTime DATETIME, p_monPnDAmount DECIMAL(19,4),
  p_strDBSerialNumber VARCHAR(100), p_dtDBExpiryDateTime DATETIME, p_nvUpdateTab VARCHAR(100), p_nv_CaseNumber VARCHAR(50),
  p_dt_CaseHearingDate DATETIME, p_int_EZoneID INT, p_mon_RefundAmount DECIMAL(19,4), p_dt_RefundDate DATETIME,
  p_nv_RefundChequeNumber VARCHAR(35), p_nv_RefundContactName VARCHAR(50), p_dt_WriteOffDate DATETIME, p_int_ReasonID INT,
  p_bit_IsPaid BIT, p_nv_VehicleDriverName VARCHAR(100), p_nv_VehicleDriverAddr1 VARCHAR(100), p_nv_VehicleDriverAddr2 VARCHAR(100),
  p_nv_VehicleDriverAddr3 VARCHAR(100), p_nv_VehicleDriverAddr4 VARCHAR(100), p_nv_VehicleDriverAddr5 VARCHAR(100),
  p_nv_VehicleDriverPostCode VARCHAR(100), p_nv_VehicleDriverCountry VARCHAR(100), p_int_HearingTypeID INT,
  p_dt_EvidenceSubmitBy DATETIME, p_bit_TaxDisplayed BIT, p_nv_HandHeldID VARCHAR(50), p_mon_ContraventionCost DECIMAL(19,4),
  p_mon_AdditionalCharge DECIMAL(19,4), p_mon_BalanceOutstanding DECIMAL(19,4), p_nv_VehicleOwnerName VARCHAR(100),
  p_nv_VehicleOwnerAddr1 VARCHAR(100), p_nv_VehicleOwnerAddr2 VARCHAR(100), p_nv_VehicleOwnerAddr3 VARCHAR(100),
  p_nv_VehicleOwnerAddr4 VARCHAR(100), p_nv_VehicleOwnerAddr5 VARCHAR(100), p_nv_VehicleOwnerPostCode VARCHAR(100),
  p_nv_VehicleOwnerCountry VARCHAR(100))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Stage INT;
  IF p_strOperation IS NOT NULL THEN
    SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_int_TicketID;
    CALL tkt_Check(p_int_TicketID, v_Stage, '002', '002', NULL);
    IF p_strOperation IN ('editTicketTopPane', 'editTicket') THEN
      IF EXISTS (SELECT 1 FROM tbl_Ticket o JOIN tbl_Ticket t ON t.int_TicketID = p_int_TicketID
          WHERE o.int_TicketID <> t.int_TicketID AND o.int_OrganisationID <=> t.int_OrganisationID
            AND (o.nv_PCNNumber = p_nv_TicketNumber OR o.nv_WarningNoticeNumber = p_nv_WarningNoticeNumber)) THEN
        SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
      END IF;
      UPDATE tbl_Ticket SET nv_WarningNoticeNumber = p_nv_WarningNoticeNumber, nv_PCNNumber = p_nv_TicketNumber, nv_VRM = p_nv_Reg,
        int_AssignedTo = NULLIF(p_int_UserAssignedTo, 0) WHERE int_TicketID = p_int_TicketID;
    END IF;
    IF p_strOperation = 'editTicket' THEN
      UPDATE tbl_Ticket SET int_OrganisationID = COALESCE(p_int_OrganisationID, int_OrganisationID), nv_Make = p_nv_Make,
        nv_Model = p_nv_Model, nv_Colour = p_nv_Colour, int_AttendantID = COALESCE(p_int_AttendantID, int_AttendantID),
        int_LocationID = p_int_LocationID, int_ContraventionID = p_int_ContraventionID, nv_SpecialIndicator = p_nv_SpecialIndicator,
        int_Priority = p_int_Priority, dt_Issued = COALESCE(p_dt_DateandTimeIssued, dt_Issued), nv_BitValues = p_nv_BitValues,
        nv_ValvePosition = p_nv_ValvePosition, nv_AffixedVehicle = p_nv_AffixedVehicle, dt_ObservedFrom = p_dt_ObservedFrom,
        int_ObservedMinutes = p_int_ObservedMinutes, dt_TaxExpireDate = p_dt_TaxExpireDate, int_TaxTypeID = p_int_TaxTypeID,
        nv_TaxNumber = p_nv_TaxNumber, nv_Type = p_nv_Type, nv_PnDSerialNumber = p_strPnDSerialNumber,
        dt_PnDStartDateTime = p_dtPnDStartDateTime, dt_PnDEndDateTime = p_dtPnDEndDateTime, mon_PnDAmount = p_monPnDAmount,
        nv_DBSerialNumber = p_strDBSerialNumber, dt_DBExpiryDateTime = p_dtDBExpiryDateTime, nv_CaseNumber = p_nv_CaseNumber,
        dt_CaseHearingDate = p_dt_CaseHearingDate
      WHERE int_TicketID = p_int_TicketID;
    ELSEIF p_strOperation = 'editTicketDetails' THEN
      UPDATE tbl_Ticket SET int_EZoneID = p_int_EZoneID, dt_TaxExpireDate = p_dt_TaxExpireDate, int_TaxTypeID = p_int_TaxTypeID,
        nv_TaxNumber = p_nv_TaxNumber, mon_RefundAmount = p_mon_RefundAmount, dt_RefundDate = p_dt_RefundDate,
        nv_RefundChequeNumber = p_nv_RefundChequeNumber, nv_RefundContactName = p_nv_RefundContactName,
        dt_WriteOffDate = p_dt_WriteOffDate, int_ReasonID = p_int_ReasonID, bit_IsPaid = COALESCE(p_bit_IsPaid, 0),
        int_AssignedTo = NULLIF(p_int_UserAssignedTo, 0), nv_CaseNumber = p_nv_CaseNumber, int_HearingTypeID = p_int_HearingTypeID,
        dt_CaseHearingDate = p_dt_CaseHearingDate, dt_EvidenceSubmitBy = p_dt_EvidenceSubmitBy
      WHERE int_TicketID = p_int_TicketID;
      CALL tkt_SetAddress(p_int_TicketID, 2, p_nv_VehicleDriverName, p_nv_VehicleDriverAddr1, p_nv_VehicleDriverAddr2,
        p_nv_VehicleDriverAddr3, p_nv_VehicleDriverAddr4, p_nv_VehicleDriverAddr5, p_nv_VehicleDriverPostCode,
        p_nv_VehicleDriverCountry, NULL);
    ELSEIF p_strOperation = 'editTicketOverview' THEN
      IF COALESCE(p_nv_HandHeldID, '') <> '' AND NOT EXISTS (SELECT 1 FROM tbl_HandHeld WHERE nv_HandHeldID = p_nv_HandHeldID) THEN
        SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
      END IF;
      UPDATE tbl_Ticket SET nv_Make = p_nv_Make, nv_Model = p_nv_Model, nv_Colour = p_nv_Colour,
        int_AttendantID = COALESCE(p_int_AttendantID, int_AttendantID), int_LocationID = p_int_LocationID,
        int_ContraventionID = p_int_ContraventionID, nv_SpecialIndicator = p_nv_SpecialIndicator, int_Priority = p_int_Priority,
        dt_Issued = COALESCE(p_dt_DateandTimeIssued, dt_Issued), nv_BitValues = p_nv_BitValues, nv_ValvePosition = p_nv_ValvePosition,
        nv_AffixedVehicle = p_nv_AffixedVehicle, dt_ObservedFrom = p_dt_ObservedFrom, int_ObservedMinutes = p_int_ObservedMinutes,
        bit_TaxDisplayed = COALESCE(p_bit_TaxDisplayed, 0), nv_HandHeldID = p_nv_HandHeldID,
        mon_Amount = COALESCE(p_mon_ContraventionCost + COALESCE(p_mon_AdditionalCharge, 0), mon_Amount),
        mon_Balance = COALESCE(p_mon_BalanceOutstanding, mon_Balance), int_AssignedTo = NULLIF(p_int_UserAssignedTo, 0)
      WHERE int_TicketID = p_int_TicketID;
      CALL tkt_SetAddress(p_int_TicketID, 1, p_nv_VehicleOwnerName, p_nv_VehicleOwnerAddr1, p_nv_VehicleOwnerAddr2,
        p_nv_VehicleOwnerAddr3, p_nv_VehicleOwnerAddr4, p_nv_VehicleOwnerAddr5, p_nv_VehicleOwnerPostCode,
        p_nv_VehicleOwnerCountry, p_int_AttendantID);
    END IF;
    CALL core_RecordEvent('Ticket', p_int_TicketID, p_int_AttendantID, NULL, v_Stage, v_Stage, NULL, 'PCN edited',
      COALESCE(p_nvUpdateTab, p_strOperation), NULL, NULL, NULL, p_ntxt_Notes, v_EventID);
  END IF;
END //

-- Imports a fine; returns "fineId~message". 001: a fine of that number exists.
CREATE PROCEDURE GTKT_SP_ImportFine(p_intAttendantID INT, p_intOrganisationID INT, p_intStageId INT, p_intFineID INT,
  p_intFineBatchFileID INT, p_dtDueDate DATETIME, p_dtCourtDate DATETIME, p_dtImportedDateTime DATETIME, p_dtEventDateTime DATETIME,
  p_nvFineNumber VARCHAR(50), p_nvStatusType VARCHAR(20), p_nvCompanyCode VARCHAR(20), p_nvDistrictCourtCode VARCHAR(20),
  p_nvDCOfficeName VARCHAR(20), p_nvDefaulterACcode VARCHAR(20), p_nvDefaulterID VARCHAR(20), p_nvCaseNumber VARCHAR(20),
  p_nvOffenceCode VARCHAR(100), p_nvOffenceDescription VARCHAR(100), p_nvFineID VARCHAR(20), p_nvCourtVenueCode VARCHAR(20),
  p_nvCourtVenueDesc VARCHAR(50), p_nvStatus VARCHAR(20), p_ntxtNotes VARCHAR(1000), p_nvLocaleID VARCHAR(10),
  p_monAmount DECIMAL(19,4), p_monBalance DECIMAL(19,4), p_dtExtractDate DATETIME, p_nvContactName VARCHAR(100),
  p_nvContactAddr1 VARCHAR(100), p_EventStatus VARCHAR(10), p_EventDescCol VARCHAR(50), p_EventTypeID INT, p_EventDescID INT,
  p_nvFileName VARCHAR(100))
BEGIN
  DECLARE v_FineID BIGINT;
  DECLARE v_EventID BIGINT;
  DECLARE v_Stage INT DEFAULT COALESCE(NULLIF(p_intStageId, 0), 180);
  IF EXISTS (SELECT 1 FROM tbl_Fine WHERE nv_FineNumber = p_nvFineNumber AND int_OrganisationID <=> p_intOrganisationID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  INSERT INTO tbl_Fine (int_OrganisationID, int_StageID, int_FineBatchFileID, nv_FineNumber, nv_StatusType, nv_CompanyCode,
    nv_DistrictCourtCode, nv_DCOfficeName, nv_DefaulterACcode, nv_DefaulterID, nv_CaseNumber, nv_OffenceCode, nv_OffenceDescription,
    nv_ExternalFineID, nv_CourtVenueCode, nv_CourtVenueDesc, nv_Status, dt_DueDate, dt_CourtDate, dt_Imported, dt_Extract,
    mon_Amount, mon_Balance, nv_ContactName, nv_ContactAddr1, nv_FileName)
  VALUES (p_intOrganisationID, v_Stage, p_intFineBatchFileID, p_nvFineNumber, p_nvStatusType, p_nvCompanyCode,
    p_nvDistrictCourtCode, p_nvDCOfficeName, p_nvDefaulterACcode, p_nvDefaulterID, p_nvCaseNumber, p_nvOffenceCode,
    p_nvOffenceDescription, p_nvFineID, p_nvCourtVenueCode, p_nvCourtVenueDesc, p_nvStatus, p_dtDueDate, p_dtCourtDate,
    COALESCE(p_dtImportedDateTime, NOW()), p_dtExtractDate, COALESCE(p_monAmount, 0), COALESCE(p_monBalance, p_monAmount, 0),
    p_nvContactName, p_nvContactAddr1, p_nvFileName);
  SET v_FineID = LAST_INSERT_ID();
  CALL core_RecordEvent('Fine', v_FineID, p_intAttendantID, p_dtEventDateTime, NULL, v_Stage, NULL,
    COALESCE(p_EventStatus, 'Fine imported'), p_EventDescCol, p_EventTypeID, p_EventDescID, NULL, p_ntxtNotes, v_EventID);
  SELECT CONCAT(v_FineID, '~Fine imported successfully.');
END //

-- Closes a fine (to p_intNextStageID, else stage 181). 001: no such open fine at that stage, or the stage is
-- not allowed next.
CREATE PROCEDURE GTKT_SP_CloseFine(p_intAttendantID INT, p_intFineId BIGINT, p_intStageId INT, p_intReasonId INT,
  p_nvStatus VARCHAR(20), p_strNotes TEXT, p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT,
  p_intNextStageID INT, p_bitSaveStageID BIT, p_intOperationID INT, p_nv_LocaleID VARCHAR(20))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Next INT DEFAULT COALESCE(NULLIF(p_intNextStageID, 0), 181);
  IF NOT EXISTS (SELECT 1 FROM tbl_Fine WHERE int_FineID = p_intFineId AND int_StageID = p_intStageId AND bit_Closed = 0)
     OR NOT EXISTS (SELECT 1 FROM tbl_NextStage WHERE int_StageID = p_intStageId AND int_NextStageID = v_Next) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  UPDATE tbl_Fine SET int_PreviousStageID = int_StageID, int_StageID = v_Next, bit_Closed = 1 WHERE int_FineID = p_intFineId;
  CALL core_RecordEvent('Fine', p_intFineId, p_intAttendantID, NULL, p_intStageId, v_Next, p_intReasonId,
    COALESCE(p_nvStatus, 'Fine closed'), p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID, p_strNotes, v_EventID);
  SELECT 'Fine closed successfully.';
END //

-- The PVT rows the external (CPMS) searches return: one per open ticket (all with p_IncludeClosed).
CREATE PROCEDURE tkt_PVTRows(p_TicketNumber VARCHAR(20), p_Reg VARCHAR(20), p_CountryID INT, p_CategoryID INT, p_TypeID INT,
  p_IncludeClosed BIT)
BEGIN
  SELECT '000' AS Code, 'INFO' AS Level, 'Success' AS Message, COALESCE(t.nv_PCNNumber, '') AS PVTNumber, t.dt_Issued AS IssueDate,
    s.nv_StageName AS Stage, t.int_StageID, t.nv_PlateCountry AS PlateSource, COALESCE(t.nv_VRM, '') AS PlateNumber,
    t.nv_PlateCategory AS PlateCategory, t.nv_PlateType AS PlateType, COALESCE(l.nv_LocationName, '') AS Location,
    t.mon_Balance AS Amount, CAST(t.mon_Balance > 0 AND t.bit_Cancelled = 0 AND s.bit_FinishState = 0 AS SIGNED) AS CanBePaid
  FROM tbl_Ticket t JOIN tbl_Stage s ON s.int_StageID = t.int_StageID LEFT JOIN tbl_Location l ON l.int_LocationID = t.int_LocationID
  WHERE (p_TicketNumber IS NULL OR t.nv_PCNNumber = p_TicketNumber) AND (p_Reg IS NULL OR t.nv_VRM = p_Reg)
    AND (COALESCE(p_CountryID, 0) = 0 OR t.int_VehiclePlateCountryID = p_CountryID)
    AND (COALESCE(p_CategoryID, 0) = 0 OR t.int_VehiclePlateCategoryID = p_CategoryID)
    AND (COALESCE(p_TypeID, 0) = 0 OR t.int_VehiclePlateTypeID = p_TypeID)
    AND (COALESCE(p_IncludeClosed, 0) = 1 OR (t.bit_Cancelled = 0 AND s.bit_FinishState = 0))
  ORDER BY t.int_TicketID;
END //

CREATE PROCEDURE GTKT_SP_SearchPVTs(p_nv_Reg VARCHAR(20), p_intVehicleCountryID INT, p_intVehicleCategoryID INT,
  p_intVehicleTypeID INT, p_bitIncludeClosed BIT, p_nvLocale VARCHAR(5), p_nvOperation VARCHAR(200))
BEGIN
  CALL tkt_PVTRows(NULL, COALESCE(p_nv_Reg, ''), p_intVehicleCountryID, p_intVehicleCategoryID, p_intVehicleTypeID, p_bitIncludeClosed);
END //

CREATE PROCEDURE GTKT_SP_SearchPVTws(p_nvTicketNumber VARCHAR(20), p_bitIncludeClosed BIT, p_nvLocale VARCHAR(5))
BEGIN
  CALL tkt_PVTRows(COALESCE(p_nvTicketNumber, ''), NULL, NULL, NULL, NULL, p_bitIncludeClosed);
END //

-- An open ticket by registration and ticket number, for payment.
CREATE PROCEDURE GTKT_SP_SearchPVTs3(p_carregistration VARCHAR(20), p_ticketnumber VARCHAR(20))
BEGIN
  SELECT 'TRUE' AS Valid, 'TICKET FOUND' AS MESSAGE, t.nv_VRM AS regnumber, t.nv_PCNNumber AS ticketnumber, 'GBP' AS Currency,
    CAST(CAST(t.mon_Balance AS DECIMAL(19,2)) AS CHAR) AS Amount, COALESCE(l.nv_LocationName, '') AS Location,
    t.dt_Issued AS IssueDateTime, COALESCE(c.nv_Description, '') AS OffenceDesc, COALESCE(o.nv_OrganisationName, '') AS Account,
    COALESCE(l.nv_Latitude, '') AS Latitude, COALESCE(l.nv_Longitude, '') AS Longitude
  FROM tbl_Ticket t JOIN tbl_Stage s ON s.int_StageID = t.int_StageID
    LEFT JOIN tbl_Location l ON l.int_LocationID = t.int_LocationID
    LEFT JOIN tbl_Contravention c ON c.int_ContraventionID = t.int_ContraventionID
    LEFT JOIN tbl_Organisation o ON o.int_OrganisationID = t.int_OrganisationID
  WHERE t.nv_VRM = p_carregistration AND t.nv_PCNNumber = p_ticketnumber AND t.bit_Cancelled = 0 AND s.bit_FinishState = 0;
END //

DELIMITER ;
