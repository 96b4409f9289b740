-- Permits (issue, edit, renew, reissue, revoke, print, grace periods, external CPMS lookups and renewal with
-- payment), scratch-card books and sales, prepay cards and recharge cards.
-- Stage ids 700..799 are this area's; 105, 114 and 115 are the stages BO_Permit.RenewPermitCPM names in its code
-- (renewal payment due, renewed, renewed after expiry), seeded here with INSERT IGNORE.
USE torriza_council;

ALTER TABLE tbl_Permit
  ADD COLUMN IF NOT EXISTS int_PermitZoneID INT,
  ADD COLUMN IF NOT EXISTS int_AttendantID INT,
  ADD COLUMN IF NOT EXISTS int_LocationID INT,
  ADD COLUMN IF NOT EXISTS dt_DOA DATETIME,
  ADD COLUMN IF NOT EXISTS dt_DateandTimeIssued DATETIME,
  ADD COLUMN IF NOT EXISTS dt_TaxExpiry DATETIME,
  ADD COLUMN IF NOT EXISTS dt_Reissued DATETIME,
  ADD COLUMN IF NOT EXISTS nv_Make VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_Model VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_Colour VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_VehicleType VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nt_VehicleDetails TEXT,
  ADD COLUMN IF NOT EXISTS int_NoOfVehicles INT,
  ADD COLUMN IF NOT EXISTS bit_AutoRenew TINYINT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS nv_Salutation VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_FirstName VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_SurName VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_BusinessName VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_FlatAppNo VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_FlatAppType VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_HouseNameNo VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_StreetName VARCHAR(50),
  ADD COLUMN IF NOT EXISTS nv_ContactName VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactAddr1 VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactAddr2 VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactAddr3 VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactAddr4 VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactAddr5 VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactPostCode VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactCountry VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactPhone VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactMobile VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_ContactEmail VARCHAR(100),
  ADD COLUMN IF NOT EXISTS nv_TaxNumber VARCHAR(20),
  ADD COLUMN IF NOT EXISTS nv_ReceiptNumber VARCHAR(20),
  ADD COLUMN IF NOT EXISTS nv_DocumentList VARCHAR(1000),
  ADD COLUMN IF NOT EXISTS nt_Notes TEXT,
  ADD COLUMN IF NOT EXISTS int_UserAssignedTo INT,
  ADD COLUMN IF NOT EXISTS int_PrintCount INT NOT NULL DEFAULT 0;

-- Renewal: mon_RenewalCost for int_DurationMonths more; bit_ProcessPayment: the online renewal takes a payment.
CREATE TABLE tbl_PermitType (
  int_PermitTypeID INT PRIMARY KEY,
  int_OrganisationID INT,
  nv_PermitTypeName VARCHAR(200) NOT NULL,
  mon_RenewalCost DECIMAL(19,4) NOT NULL DEFAULT 0,
  int_DurationMonths INT NOT NULL DEFAULT 12,
  bit_Renewable TINYINT NOT NULL DEFAULT 1,
  bit_ProcessPayment TINYINT NOT NULL DEFAULT 1
);

CREATE TABLE tbl_PermitZone (
  int_PermitZoneID INT PRIMARY KEY,
  nv_ZoneName VARCHAR(200) NOT NULL
);

-- The grace period (minutes) of an organisation's permits from its effective date on.
CREATE TABLE tbl_PermitGracePeriod (
  int_GracePeriodID INT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT NOT NULL,
  int_GracePeriod INT NOT NULL,
  dt_EffectiveDate DATETIME NOT NULL,
  int_AttendantID INT
);

-- Payments of permits, scratch-card sales, prepay and recharge cards (nv_ObjectType names the object).
CREATE TABLE tbl_PermitPayment (
  int_PaymentID BIGINT NOT NULL DEFAULT NEXT VALUE FOR seq_PaymentID PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_EventID BIGINT,
  int_AttendantID INT,
  int_PaymentTypeID INT,
  int_CardTypeID INT,
  nv_CardNumber VARCHAR(20),
  nv_ChequeNumber VARCHAR(20),
  nv_ReceiptNumber VARCHAR(20),
  nv_PayeeName VARCHAR(70),
  nv_AuthCode VARCHAR(50),
  nv_TRef VARCHAR(50),
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0,
  dt_PaymentDate DATETIME,
  bit_Undone TINYINT NOT NULL DEFAULT 0,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE tbl_ScratchCardType (
  int_ScratchCardTypeID INT PRIMARY KEY,
  nv_Name VARCHAR(200) NOT NULL,
  mon_BookCost DECIMAL(19,4) NOT NULL DEFAULT 0
);

-- A sale of scratch-card books to a contact (AddScratchCard, IssueScratchCardPermit).
CREATE TABLE tbl_ScratchCardSale (
  int_ScratchCardSaleID INT AUTO_INCREMENT PRIMARY KEY,
  nv_SalesNumber VARCHAR(50),
  nv_Name VARCHAR(1000),
  int_OrganisationID INT,
  int_ScratchCardTypeID INT,
  int_ScratchCardZoneID INT,
  int_ContactID INT,
  int_PermitID BIGINT,
  int_StageID INT NOT NULL,
  int_BookCount INT NOT NULL DEFAULT 0,
  mon_Total DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Balance DECIMAL(19,4) NOT NULL DEFAULT 0,
  bit_Paid TINYINT NOT NULL DEFAULT 0,
  dt_Issued DATETIME,
  nv_DocumentList VARCHAR(1000),
  nv_ContactName VARCHAR(100), nv_ContactAddr1 VARCHAR(100), nv_ContactAddr2 VARCHAR(100), nv_ContactAddr3 VARCHAR(100),
  nv_ContactAddr4 VARCHAR(100), nv_ContactAddr5 VARCHAR(100), nv_ContactPostCode VARCHAR(100),
  nv_ContactCountry VARCHAR(100), nv_ContactPhone VARCHAR(100)
);

-- One book of scratch cards; int_ScratchCardSaleID is the sale it is on (NULL when in stock).
CREATE TABLE tbl_ScratchCardBook (
  int_BookID INT AUTO_INCREMENT PRIMARY KEY,
  nv_BookNumber VARCHAR(50) NOT NULL UNIQUE,
  int_ScratchCardSaleID INT,
  int_StageID INT NOT NULL
);

CREATE TABLE tbl_PrePayCard (
  int_eCardID INT AUTO_INCREMENT PRIMARY KEY,
  nv_eCardNumber VARCHAR(50) NOT NULL UNIQUE,
  int_OrganisationID INT,
  int_eCardTypeID INT,
  int_StageID INT NOT NULL,
  mon_AdditionalCharges DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_AdditionalTaxCharges DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Balance DECIMAL(19,4) NOT NULL DEFAULT 0,
  nv_Name VARCHAR(200), nv_Phone VARCHAR(50), nv_Nationality VARCHAR(100), nv_Language VARCHAR(100),
  bit_Cancelled TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE tbl_RechargeCard (
  int_RechargeCardID INT AUTO_INCREMENT PRIMARY KEY,
  nv_CardNumber VARCHAR(50) NOT NULL UNIQUE,
  int_OrganisationID INT,
  int_RechargeCardTypeID INT,
  int_StageID INT NOT NULL,
  mon_AdditionalCharges DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_AdditionalTaxCharges DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Balance DECIMAL(19,4) NOT NULL DEFAULT 0,
  nv_Name VARCHAR(200), nv_Phone VARCHAR(50), nv_Nationality VARCHAR(100), nv_Language VARCHAR(100),
  nv_CardExpiry VARCHAR(20), nv_CardCVC VARCHAR(30), nv_EmirateID VARCHAR(50), nv_InfoCommResponse VARCHAR(1000),
  bit_Active TINYINT NOT NULL DEFAULT 0,
  bit_NotWhiteListed TINYINT NOT NULL DEFAULT 0,
  bit_Cancelled TINYINT NOT NULL DEFAULT 0,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

INSERT INTO tbl_PermitType (int_PermitTypeID, int_OrganisationID, nv_PermitTypeName, mon_RenewalCost, int_DurationMonths, bit_Renewable, bit_ProcessPayment)
  VALUES (700, 1, 'Resident permit', 50, 12, 1, 1), (701, 1, 'Business permit', 0, 12, 1, 0);
INSERT INTO tbl_PermitZone (int_PermitZoneID, nv_ZoneName) VALUES (700, 'Zone A'), (701, 'Zone B');
INSERT INTO tbl_ScratchCardType (int_ScratchCardTypeID, nv_Name, mon_BookCost) VALUES (700, 'Visitor scratch cards', 10);

INSERT IGNORE INTO tbl_Stage (int_StageID, nv_StageName, nv_ObjectType, bit_FinishState) VALUES
  (105, 'Renewal payment due', 'Permit', 0), (114, 'Permit renewed', 'Permit', 0), (115, 'Permit renewed after expiry', 'Permit', 0);
INSERT INTO tbl_Stage (int_StageID, nv_StageName, nv_ObjectType, bit_FinishState) VALUES
  (700, 'Permit on waiting list', 'Permit', 0), (701, 'Permit issued', 'Permit', 0), (702, 'Permit reissued', 'Permit', 0),
  (703, 'Permit revoked', 'Permit', 1), (704, 'Permit awaiting payment', 'Permit', 0),
  (710, 'Scratch cards sold, unpaid', 'ScratchCardSale', 0), (711, 'Scratch cards paid', 'ScratchCardSale', 0),
  (712, 'Scratch card books returned', 'ScratchCardSale', 1), (713, 'Scratch card books revoked', 'ScratchCardSale', 1),
  (720, 'Scratch card book in stock', 'ScratchCardBook', 0),
  (730, 'Prepay card issued', 'PrePayCard', 0), (731, 'Prepay card undone', 'PrePayCard', 1),
  (740, 'Recharge card added', 'RechargeCard', 0), (741, 'Recharge card active', 'RechargeCard', 0),
  (742, 'Recharge card deactivated', 'RechargeCard', 0), (743, 'Recharge card undone', 'RechargeCard', 1);
INSERT IGNORE INTO tbl_NextStage (int_StageID, int_NextStageID) VALUES
  (700, 701), (700, 703), (704, 701), (704, 703), (701, 702), (701, 703), (701, 704), (701, 114), (701, 115), (701, 105),
  (702, 703), (702, 114), (702, 115), (702, 105), (114, 105), (115, 105), (105, 114), (105, 115), (105, 701),
  (114, 115), (115, 114), (114, 702), (115, 702), (114, 703), (115, 703),
  -- the permit issue letter's mail merge (db/50_letters.sql): printed, the permit goes on as an issued one
  (701, 591), (591, 702), (591, 703), (591, 704), (591, 114), (591, 115), (591, 105),
  (710, 711), (710, 712), (710, 713), (711, 712), (711, 713),
  (730, 731), (740, 741), (740, 743), (741, 742), (741, 743), (742, 741), (742, 743);

DELIMITER //

-- Current stage of one of this area's objects other than a permit (NULL when it is missing or cancelled).
CREATE FUNCTION perm_StageOf(p_ObjectType VARCHAR(50), p_ObjectID BIGINT) RETURNS INT READS SQL DATA
BEGIN
  DECLARE v_Stage INT;
  CASE p_ObjectType
    WHEN 'ScratchCardSale' THEN SELECT int_StageID INTO v_Stage FROM tbl_ScratchCardSale WHERE int_ScratchCardSaleID = p_ObjectID;
    WHEN 'PrePayCard' THEN SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_PrePayCard WHERE int_eCardID = p_ObjectID;
    WHEN 'RechargeCard' THEN SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_RechargeCard WHERE int_RechargeCardID = p_ObjectID;
  END CASE;
  RETURN v_Stage;
END //

-- The shared action on a scratch-card sale or a card: with p_StageID it must be at that stage (else 001); with
-- a next stage other than the current one, that stage must be allowed (else 100) and the object moves there;
-- the event is recorded and returned in p_EventID.
CREATE PROCEDURE perm_Action(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_StageID INT, p_NextStageID INT, p_AttendantID INT,
  p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_Status VARCHAR(200), p_Desc VARCHAR(1000),
  p_EventTypeID INT, p_EventDescID INT, p_OperationID INT, OUT p_EventID BIGINT)
BEGIN
  DECLARE v_Stage INT DEFAULT perm_StageOf(p_ObjectType, p_ObjectID);
  DECLARE v_Next INT DEFAULT IF(p_NextStageID IS NULL OR p_NextStageID = 0, v_Stage, p_NextStageID);
  IF v_Stage IS NULL OR (p_StageID IS NOT NULL AND p_StageID <> v_Stage) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  IF v_Next <> v_Stage THEN
    CALL core_CheckNextStage(v_Stage, v_Next);
    CASE p_ObjectType
      WHEN 'ScratchCardSale' THEN UPDATE tbl_ScratchCardSale SET int_StageID = v_Next WHERE int_ScratchCardSaleID = p_ObjectID;
      WHEN 'PrePayCard' THEN UPDATE tbl_PrePayCard SET int_StageID = v_Next WHERE int_eCardID = p_ObjectID;
      WHEN 'RechargeCard' THEN UPDATE tbl_RechargeCard SET int_StageID = v_Next WHERE int_RechargeCardID = p_ObjectID;
    END CASE;
  END IF;
  CALL core_RecordEvent(p_ObjectType, p_ObjectID, p_AttendantID, p_EventDateTime, v_Stage, v_Next, p_ReasonID, p_Status,
    p_Desc, p_EventTypeID, p_EventDescID, p_OperationID, p_Notes, p_EventID);
END //

-- Records a payment of a permit, sale or card; returns its id in p_PaymentID.
CREATE PROCEDURE perm_RecordPayment(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_EventID BIGINT, p_AttendantID INT,
  p_PaymentTypeID INT, p_CardTypeID INT, p_CardNumber VARCHAR(20), p_ChequeNumber VARCHAR(20), p_ReceiptNumber VARCHAR(20),
  p_PayeeName VARCHAR(70), p_AuthCode VARCHAR(50), p_TRef VARCHAR(50), p_Amount DECIMAL(19,4), p_PaymentDate DATETIME,
  OUT p_PaymentID BIGINT)
BEGIN
  INSERT INTO tbl_PermitPayment (nv_ObjectType, int_ObjectID, int_EventID, int_AttendantID, int_PaymentTypeID, int_CardTypeID,
    nv_CardNumber, nv_ChequeNumber, nv_ReceiptNumber, nv_PayeeName, nv_AuthCode, nv_TRef, mon_Amount, dt_PaymentDate)
  VALUES (p_ObjectType, p_ObjectID, p_EventID, p_AttendantID, p_PaymentTypeID, NULLIF(p_CardTypeID, 0), p_CardNumber,
    p_ChequeNumber, p_ReceiptNumber, p_PayeeName, p_AuthCode, p_TRef, COALESCE(p_Amount, 0), COALESCE(p_PaymentDate, NOW()));
  SET p_PaymentID = PREVIOUS VALUE FOR seq_PaymentID;
END //

-- 001: the permit number is taken by another permit.
CREATE PROCEDURE perm_CheckPermitNumber(p_PermitNumber VARCHAR(50), p_PermitID BIGINT)
BEGIN
  IF p_PermitNumber IS NOT NULL AND EXISTS (SELECT 1 FROM tbl_Permit WHERE nv_PermitNumber = p_PermitNumber
      AND int_PermitID <> COALESCE(p_PermitID, 0)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
END //

-- 001: the permit number exists already. Adds the permit at p_intStageId; returns "permitID~message".
CREATE PROCEDURE GTKT_SP_PermitAddNew(p_intAttendantID INT, p_intOrganisationID INT, p_strPermitNumber VARCHAR(50),
  p_intPermitTypeId INT, p_intPermitZoneId INT, p_dtIssueDate DATETIME, p_dtValidUntil DATETIME, p_dtDOA DATETIME,
  p_strSalutation VARCHAR(50), p_strFirstName VARCHAR(50), p_strSurName VARCHAR(50), p_strBusinessName VARCHAR(50),
  p_strFlatAppNo VARCHAR(50), p_strFlatAppType VARCHAR(50), p_strHouseNameNo VARCHAR(50), p_strStreetName VARCHAR(50),
  p_strContactAddr2 VARCHAR(100), p_strContactAddr3 VARCHAR(100), p_strContactAddr4 VARCHAR(100),
  p_strContactPostCode VARCHAR(100), p_strContactPhone VARCHAR(100), p_strContactMobile VARCHAR(100),
  p_strContactEmail VARCHAR(100), p_nvDocumentList VARCHAR(1000), p_strNotes TEXT, p_intStageId INT,
  p_strEventNotes VARCHAR(1000), p_bitOverrideAddressQuota TINYINT, p_intAddressMatchCount INT,
  p_strVehicleDetails VARCHAR(4000), p_monPermitCost DECIMAL(19,4), p_isAutoRenew TINYINT, p_intNoOfVehiclesAdded INT,
  p_nvLocaleID VARCHAR(10), p_intLocationId INT)
BEGIN
  DECLARE v_ID BIGINT;
  DECLARE v_EventID BIGINT;
  CALL perm_CheckPermitNumber(p_strPermitNumber, NULL);
  INSERT INTO tbl_Permit (nv_PermitNumber, int_OrganisationID, int_PermitTypeID, int_PermitZoneID, int_StageID, int_AttendantID,
    int_LocationID, dt_Start, dt_End, dt_DOA, dt_DateandTimeIssued, nv_Salutation, nv_FirstName, nv_SurName, nv_BusinessName,
    nv_FlatAppNo, nv_FlatAppType, nv_HouseNameNo, nv_StreetName, nv_ContactAddr2, nv_ContactAddr3, nv_ContactAddr4,
    nv_ContactPostCode, nv_ContactPhone, nv_ContactMobile, nv_ContactEmail, nv_DocumentList, nt_Notes, nt_VehicleDetails,
    int_NoOfVehicles, bit_AutoRenew, mon_Amount, mon_Balance)
  VALUES (p_strPermitNumber, p_intOrganisationID, p_intPermitTypeId, p_intPermitZoneId, p_intStageId, p_intAttendantID,
    p_intLocationId, p_dtIssueDate, p_dtValidUntil, p_dtDOA, NOW(), p_strSalutation, p_strFirstName, p_strSurName,
    p_strBusinessName, p_strFlatAppNo, p_strFlatAppType, p_strHouseNameNo, p_strStreetName, p_strContactAddr2,
    p_strContactAddr3, p_strContactAddr4, p_strContactPostCode, p_strContactPhone, p_strContactMobile, p_strContactEmail,
    p_nvDocumentList, p_strNotes, p_strVehicleDetails, p_intNoOfVehiclesAdded, COALESCE(p_isAutoRenew, 0),
    COALESCE(p_monPermitCost, 0), COALESCE(p_monPermitCost, 0));
  SET v_ID = LAST_INSERT_ID();
  -- The organisation's last permit number is what AutoGeneratePermitNumber counts on from.
  UPDATE tbl_Configuration SET nv_PermitNumber = p_strPermitNumber
  WHERE int_OrganisationID = p_intOrganisationID AND CHAR_LENGTH(p_strPermitNumber) = CHAR_LENGTH(nv_PermitNumPattern);
  CALL core_RecordEvent('Permit', v_ID, p_intAttendantID, NOW(), NULL, p_intStageId, NULL, 'Open', 'AddPermit',
    NULL, NULL, NULL, p_strEventNotes, v_EventID);
  SELECT CONCAT(v_ID, '~Permit added successfully');
END //

-- 100: the permit is no longer at p_intStageId, or the next stage is not allowed. Returns "permitID~message".
CREATE PROCEDURE GTKT_SP_EditPermit(p_intAttendantID INT, p_intOrganisationID INT, p_strPermitNumber VARCHAR(50),
  p_intPermitTypeId INT, p_intPermitZoneId INT, p_dtIssueDate DATETIME, p_dtValidUntil DATETIME, p_dtDOA DATETIME,
  p_strSalutation VARCHAR(50), p_strFirstName VARCHAR(50), p_strSurName VARCHAR(50), p_strBusinessName VARCHAR(50),
  p_strFlatAppNo VARCHAR(50), p_strFlatAppType VARCHAR(50), p_strHouseNameNo VARCHAR(50), p_strStreetName VARCHAR(50),
  p_strContactAddr2 VARCHAR(100), p_strContactAddr3 VARCHAR(100), p_strContactAddr4 VARCHAR(100),
  p_strContactPostCode VARCHAR(100), p_strContactPhone VARCHAR(100), p_strContactMobile VARCHAR(100),
  p_strContactEmail VARCHAR(100), p_nvDocumentList VARCHAR(1000), p_strNotes TEXT, p_intStageId INT,
  p_strEventNotes VARCHAR(1000), p_strVehicleDetails VARCHAR(4000), p_monPermitCost DECIMAL(19,4), p_isAutoRenew TINYINT,
  p_intNoOfVehiclesAdded INT, p_intNextStage INT, p_IsSaveStage TINYINT, p_intNextStageIfBalanceHigh INT,
  p_intOperationID INT, p_pstrDescCol VARCHAR(1000), p_pstrStatus VARCHAR(200), p_pintEventTypeID INT,
  p_pintEventDescID INT, p_intPermitID INT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_Balance DECIMAL(19,4);
  DECLARE v_Next INT DEFAULT NULL;
  DECLARE v_EventID BIGINT;
  SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Permit WHERE int_PermitID = p_intPermitID;
  IF v_Stage IS NULL OR v_Stage <> p_intStageId THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '100';
  END IF;
  SELECT mon_Balance + COALESCE(p_monPermitCost, mon_Amount) - mon_Amount INTO v_Balance FROM tbl_Permit WHERE int_PermitID = p_intPermitID;
  IF p_IsSaveStage THEN
    SET v_Next = IF(v_Balance > 0 AND p_intNextStageIfBalanceHigh > 0, p_intNextStageIfBalanceHigh, p_intNextStage);
  END IF;
  CALL core_Action('Permit', p_intPermitID, p_intStageId, v_Next, p_intAttendantID, NOW(), p_strEventNotes, NULL,
    p_pstrStatus, p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  UPDATE tbl_Permit SET nv_PermitNumber = COALESCE(p_strPermitNumber, nv_PermitNumber), int_PermitTypeID = p_intPermitTypeId,
    int_PermitZoneID = p_intPermitZoneId, dt_Start = p_dtIssueDate, dt_End = p_dtValidUntil, dt_DOA = p_dtDOA,
    nv_Salutation = p_strSalutation, nv_FirstName = p_strFirstName, nv_SurName = p_strSurName, nv_BusinessName = p_strBusinessName,
    nv_FlatAppNo = p_strFlatAppNo, nv_FlatAppType = p_strFlatAppType, nv_HouseNameNo = p_strHouseNameNo,
    nv_StreetName = p_strStreetName, nv_ContactAddr2 = p_strContactAddr2, nv_ContactAddr3 = p_strContactAddr3,
    nv_ContactAddr4 = p_strContactAddr4, nv_ContactPostCode = p_strContactPostCode, nv_ContactPhone = p_strContactPhone,
    nv_ContactMobile = p_strContactMobile, nv_ContactEmail = p_strContactEmail, nv_DocumentList = p_nvDocumentList,
    nt_Notes = p_strNotes, nt_VehicleDetails = p_strVehicleDetails, int_NoOfVehicles = p_intNoOfVehiclesAdded,
    bit_AutoRenew = COALESCE(p_isAutoRenew, 0),
    mon_Balance = v_Balance, mon_Amount = COALESCE(p_monPermitCost, mon_Amount)
  WHERE int_PermitID = p_intPermitID;
  SELECT CONCAT(p_intPermitID, '~Permit updated successfully');
END //

-- Edit from the permit view. 001: the permit number is taken by another permit. Returns the permit id.
CREATE PROCEDURE GTKT_SP_PermitEdit(p_intAttendantID INT, p_strEventNotes VARCHAR(1000), p_strPermitNumber VARCHAR(50),
  p_strReg VARCHAR(20), p_nvDocumentList VARCHAR(1000), p_intPermitTypeId INT, p_intPermitZoneId INT, p_strMake VARCHAR(50),
  p_strModel VARCHAR(50), p_strColor VARCHAR(50), p_strVehicleType VARCHAR(50), p_dtIssueDate DATETIME,
  p_dtValidUntil DATETIME, p_dtTaxExpiry DATETIME, p_dtDOA DATETIME, p_dtDateandTimeIssued DATETIME,
  p_strContactName VARCHAR(100), p_strContactAddr1 VARCHAR(100), p_strContactAddr2 VARCHAR(100),
  p_strContactAddr3 VARCHAR(100), p_strContactAddr4 VARCHAR(100), p_strContactAddr5 VARCHAR(100),
  p_strContactPostCode VARCHAR(100), p_strContactCountry VARCHAR(100), p_strContactPhone VARCHAR(100),
  p_strTaxNumber VARCHAR(20), p_strReceiptNumber VARCHAR(20), p_strNotes TEXT, p_intPermitID INT, p_intUserAssignedTo INT,
  p_bitOverrideAddressQuota TINYINT, p_intAddressMatchCount INT, p_intNewStageID INT)
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_EventID BIGINT;
  SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Permit WHERE int_PermitID = p_intPermitID;
  CALL perm_CheckPermitNumber(p_strPermitNumber, p_intPermitID);
  CALL core_Action('Permit', p_intPermitID, v_Stage, p_intNewStageID, p_intAttendantID, NOW(), p_strEventNotes, NULL,
    'Open', 'EditViewPermit', NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Permit SET nv_PermitNumber = COALESCE(p_strPermitNumber, nv_PermitNumber), nv_VRM = p_strReg,
    nv_DocumentList = p_nvDocumentList, int_PermitTypeID = p_intPermitTypeId, int_PermitZoneID = p_intPermitZoneId,
    nv_Make = p_strMake, nv_Model = p_strModel, nv_Colour = p_strColor, nv_VehicleType = p_strVehicleType,
    dt_Start = p_dtIssueDate, dt_End = p_dtValidUntil, dt_TaxExpiry = p_dtTaxExpiry, dt_DOA = p_dtDOA,
    dt_DateandTimeIssued = p_dtDateandTimeIssued, nv_ContactName = p_strContactName, nv_ContactAddr1 = p_strContactAddr1,
    nv_ContactAddr2 = p_strContactAddr2, nv_ContactAddr3 = p_strContactAddr3, nv_ContactAddr4 = p_strContactAddr4,
    nv_ContactAddr5 = p_strContactAddr5, nv_ContactPostCode = p_strContactPostCode, nv_ContactCountry = p_strContactCountry,
    nv_ContactPhone = p_strContactPhone, nv_TaxNumber = p_strTaxNumber, nv_ReceiptNumber = p_strReceiptNumber,
    nt_Notes = p_strNotes, int_UserAssignedTo = NULLIF(p_intUserAssignedTo, 0)
  WHERE int_PermitID = p_intPermitID;
  SELECT p_intPermitID;
END //

-- Issues a permit on the waiting list (at p_intStageID) with its details: it moves to 'Permit issued' (701).
-- 001: it is no longer at that stage (issued by another user); 002: its permit number is taken by another permit;
-- 003: it is in a finish state.
CREATE PROCEDURE GTKT_SP_IssuePermitFromWaitingList(p_intPermitID INT, p_intAttendantID INT, p_strPermitNumber VARCHAR(50),
  p_strReg VARCHAR(20), p_intPermitTypeId INT, p_intPermitZoneId INT, p_strMake VARCHAR(50), p_strModel VARCHAR(50),
  p_strColor VARCHAR(50), p_strVehicleType VARCHAR(50), p_dtIssueDate DATETIME, p_dtValidUntil DATETIME,
  p_dtTaxExpiry DATETIME, p_dtDOA DATETIME, p_dtDateandTimeIssued DATETIME, p_strContactName VARCHAR(100),
  p_strContactAddr1 VARCHAR(100), p_strContactAddr2 VARCHAR(100), p_strContactAddr3 VARCHAR(100),
  p_strContactAddr4 VARCHAR(100), p_strContactAddr5 VARCHAR(100), p_strContactPostCode VARCHAR(100),
  p_strContactCountry VARCHAR(100), p_strContactPhone VARCHAR(100), p_strTaxNumber VARCHAR(20),
  p_strReceiptNumber VARCHAR(20), p_strNotes TEXT, p_nvDocumentList VARCHAR(1000), p_strEventNotes VARCHAR(2000),
  p_intUserAssignedTo INT, p_intStageID INT, p_intReasonID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  IF EXISTS (SELECT 1 FROM tbl_Permit p JOIN tbl_Stage s ON s.int_StageID = p.int_StageID
             WHERE p.int_PermitID = p_intPermitID AND s.bit_FinishState = 1) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
  END IF;
  CALL core_CheckStage('Permit', p_intPermitID, p_intStageID);
  IF p_strPermitNumber IS NOT NULL AND EXISTS (SELECT 1 FROM tbl_Permit WHERE nv_PermitNumber = p_strPermitNumber
      AND int_PermitID <> p_intPermitID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL core_Action('Permit', p_intPermitID, p_intStageID, 701, p_intAttendantID, NOW(), p_strEventNotes, p_intReasonID,
    'Open', 'IssuePermitFromWaitingList', NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Permit SET nv_PermitNumber = COALESCE(p_strPermitNumber, nv_PermitNumber), nv_VRM = p_strReg,
    int_PermitTypeID = p_intPermitTypeId, int_PermitZoneID = p_intPermitZoneId, nv_Make = p_strMake, nv_Model = p_strModel,
    nv_Colour = p_strColor, nv_VehicleType = p_strVehicleType, dt_Start = p_dtIssueDate, dt_End = p_dtValidUntil,
    dt_TaxExpiry = p_dtTaxExpiry, dt_DOA = p_dtDOA, dt_DateandTimeIssued = p_dtDateandTimeIssued,
    nv_ContactName = p_strContactName, nv_ContactAddr1 = p_strContactAddr1, nv_ContactAddr2 = p_strContactAddr2,
    nv_ContactAddr3 = p_strContactAddr3, nv_ContactAddr4 = p_strContactAddr4, nv_ContactAddr5 = p_strContactAddr5,
    nv_ContactPostCode = p_strContactPostCode, nv_ContactCountry = p_strContactCountry, nv_ContactPhone = p_strContactPhone,
    nv_TaxNumber = p_strTaxNumber, nv_ReceiptNumber = p_strReceiptNumber, nt_Notes = p_strNotes,
    nv_DocumentList = p_nvDocumentList, int_UserAssignedTo = NULLIF(p_intUserAssignedTo, 0)
  WHERE int_PermitID = p_intPermitID;
  SELECT 'Permit issued successfully';
END //

-- 001: the permit is no longer at p_int_StageID. Records the print on the permit.
CREATE PROCEDURE GTKT_SP_PrintPermit(p_intPermitID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_strNotes TEXT, p_nv_Operation VARCHAR(50), p_nv_EventDateTime VARCHAR(50), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_Action('Permit', p_intPermitID, p_int_StageID, NULL, p_int_AttendantID, p_dt_EventDateTime, p_strNotes, NULL,
    'Open', COALESCE(p_nv_Operation, 'PrintPermit'), NULL, NULL, NULL, v_EventID);
  UPDATE tbl_Permit SET int_PrintCount = int_PrintCount + 1 WHERE int_PermitID = p_intPermitID;
  SELECT 'Permit printed successfully';
END //

-- 001: the permit is cancelled or no longer at p_intStageId; 002: it is in a finish state (already revoked).
CREATE PROCEDURE GTKT_SP_RevokePermit(p_PermitID INT, p_intAttendantID INT, p_strNotes TEXT, p_intrevokeReasonId INT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_pstrStatus VARCHAR(10), p_pstrDescCol VARCHAR(100), p_pintEventTypeID INT,
  p_pintEventDescID INT, p_intNewStageID INT, p_boolIsSaveStage TINYINT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_CheckStage('Permit', p_PermitID, p_intStageId);
  IF (SELECT bit_FinishState FROM tbl_Stage WHERE int_StageID = p_intStageId) = 1 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL core_Action('Permit', p_PermitID, p_intStageId, IF(p_boolIsSaveStage, p_intNewStageID, NULL), p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intrevokeReasonId, p_pstrStatus, p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID,
    NULL, v_EventID);
  SELECT 'Permit revoked successfully';
END //

-- 001: the permit is cancelled (no longer there to reissue); 002: it is in a finish state; 100: the next stage is
-- not allowed.
CREATE PROCEDURE GTKT_SP_ReissuePermit(p_intAttendantID INT, p_intPermitID INT, p_dtReissueDate DATETIME, p_strNotes TEXT,
  p_strVehicleDetails VARCHAR(4000), p_intNoOfVehiclesAdded INT, p_IsAutoRenew TINYINT, p_intNewStageID INT,
  p_intReasonID INT, p_boolIsSaveStage TINYINT, p_pstrStatus VARCHAR(10), p_pstrDescCol VARCHAR(100),
  p_pintEventTypeID INT, p_pintEventDescID INT, p_nvLocaleID VARCHAR(10), p_intOperationID INT)
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_EventID BIGINT;
  SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Permit WHERE int_PermitID = p_intPermitID;
  IF v_Stage IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  IF (SELECT bit_FinishState FROM tbl_Stage WHERE int_StageID = v_Stage) = 1 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL core_Action('Permit', p_intPermitID, v_Stage, IF(p_boolIsSaveStage, p_intNewStageID, NULL), p_intAttendantID,
    p_dtReissueDate, p_strNotes, p_intReasonID, p_pstrStatus, p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID,
    p_intOperationID, v_EventID);
  UPDATE tbl_Permit SET dt_Reissued = COALESCE(p_dtReissueDate, NOW()), nt_VehicleDetails = COALESCE(p_strVehicleDetails, nt_VehicleDetails),
    int_NoOfVehicles = p_intNoOfVehiclesAdded, bit_AutoRenew = COALESCE(p_IsAutoRenew, 0)
  WHERE int_PermitID = p_intPermitID;
  SELECT 'Permit reissued successfully';
END //

-- Renews a permit to the dates given and charges its type's renewal cost. A renewal to 'renewed' (114, 115) of a type
-- that takes payment waits at 'renewal payment due' (105), from which the payment moves it on. 001: the permit is
-- cancelled or in a finish state; 100: the new stage is not allowed.
CREATE PROCEDURE GTKT_SP_PermitRenew(p_intPermitID INT, p_intAttendantID INT, p_dtIssueDate DATETIME, p_dtValidUntil DATETIME,
  p_dtDOA DATETIME, p_strNotes TEXT, p_strEventNotes VARCHAR(2000), p_intNewStageID INT, p_intReasonID INT,
  p_boolIsSaveStage TINYINT, p_pstrStatus VARCHAR(20), p_pstrDescCol VARCHAR(50), p_pintEventDescID INT, p_pintEventTypeID INT,
  p_nvLocaleID VARCHAR(10), p_intOperationID INT)
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_EventID BIGINT;
  DECLARE v_TakesPayment TINYINT;
  SELECT IF(p.bit_Cancelled OR s.bit_FinishState, NULL, p.int_StageID), COALESCE(t.bit_ProcessPayment, 0)
    INTO v_Stage, v_TakesPayment
  FROM tbl_Permit p LEFT JOIN tbl_Stage s ON s.int_StageID = p.int_StageID
    LEFT JOIN tbl_PermitType t ON t.int_PermitTypeID = p.int_PermitTypeID
  WHERE p.int_PermitID = p_intPermitID;
  IF v_Stage IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  CALL core_Action('Permit', p_intPermitID, v_Stage,
    IF(p_boolIsSaveStage, IF(v_TakesPayment = 1 AND p_intNewStageID IN (114, 115), 105, p_intNewStageID), NULL),
    p_intAttendantID, NOW(), p_strEventNotes, p_intReasonID, p_pstrStatus, p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID,
    p_intOperationID, v_EventID);
  UPDATE tbl_Permit p LEFT JOIN tbl_PermitType t ON t.int_PermitTypeID = p.int_PermitTypeID
  SET p.dt_Start = p_dtIssueDate, p.dt_End = p_dtValidUntil, p.dt_DOA = COALESCE(p_dtDOA, p.dt_DOA),
    p.nt_Notes = COALESCE(p_strNotes, p.nt_Notes),
    p.mon_Amount = p.mon_Amount + COALESCE(t.mon_RenewalCost, 0), p.mon_Balance = p.mon_Balance + COALESCE(t.mon_RenewalCost, 0)
  WHERE p.int_PermitID = p_intPermitID;
  SELECT 'Permit renewed successfully';
END //

-- Adds p_AdjustedAmount to the permit's balance and, with p_boolIsSaveStage, moves it to p_intNewStageID (or to
-- p_intNextStageIfBalanceZero when the balance comes to zero). 100: that stage is not allowed next.
CREATE PROCEDURE GTKT_SP_AdjustPermitBalance(p_intAttendantID INT, p_intPermitID INT, p_AdjustedAmount DECIMAL(19,4),
  p_strNotes TEXT, p_intNewStageID INT, p_intReasonID INT, p_boolIsSaveStage TINYINT, p_pstrStatus VARCHAR(10),
  p_pstrDescCol VARCHAR(50), p_pintEventDescID INT, p_pintEventTypeID INT, p_intNextStageIfBalanceZero INT,
  p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_Balance DECIMAL(19,4);
  DECLARE v_EventID BIGINT;
  SELECT int_StageID, mon_Balance + COALESCE(p_AdjustedAmount, 0) INTO v_Stage, v_Balance FROM tbl_Permit
  WHERE int_PermitID = p_intPermitID AND bit_Cancelled = 0;
  CALL core_Action('Permit', p_intPermitID, v_Stage,
    IF(p_boolIsSaveStage, IF(v_Balance = 0 AND p_intNextStageIfBalanceZero > 0, p_intNextStageIfBalanceZero, p_intNewStageID), NULL),
    p_intAttendantID, NOW(), p_strNotes, p_intReasonID, p_pstrStatus, p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID,
    NULL, v_EventID);
  UPDATE tbl_Permit SET mon_Balance = v_Balance WHERE int_PermitID = p_intPermitID;
  SELECT 'Permit balance adjusted successfully';
END //

-- Two phases (p_nv_Operation): payPermitEventEntry checks the permit is at p_int_StageID (001) and that the next
-- stage is allowed (100), records the event and returns its id; payPermitPaymentEntry records the payment of
-- p_mon_PermitTotal against that event, lowers the balance, moves the permit to p_intNextStage and returns a message.
CREATE PROCEDURE GTKT_SP_PayPermit(p_int_PermitID INT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_ntxt_EventNotes TEXT, p_int_StageID INT, p_int_PaymentTypeID INT, p_nv_CardNumber VARCHAR(20), p_int_CardTypeID INT,
  p_nv_ReceiptNumber VARCHAR(20), p_nv_ChequeNumber VARCHAR(20), p_nv_PayeeName VARCHAR(70), p_mon_PermitTotal DECIMAL(19,4),
  p_intEventTypeID INT, p_intEventDescID INT, p_nvStatus VARCHAR(20), p_nvDesc VARCHAR(1000), p_intNextStage INT,
  p_bitSaveStage TINYINT, p_nv_Operation VARCHAR(100), p_intEventID INT, p_nv_AuthCode VARCHAR(50), p_nv_TRef VARCHAR(50),
  p_intReasonID INT, p_nvLocaleId VARCHAR(10), p_dtPaymentDate DATETIME, p_intOperationID INT)
BEGIN
  DECLARE v_Next INT DEFAULT IF(COALESCE(p_bitSaveStage, 1) AND p_intNextStage > 0, p_intNextStage, p_int_StageID);
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  CALL core_CheckStage('Permit', p_int_PermitID, p_int_StageID);
  IF v_Next <> p_int_StageID THEN
    CALL core_CheckNextStage(p_int_StageID, v_Next);
  END IF;
  IF p_nv_Operation = 'payPermitEventEntry' THEN
    CALL core_RecordEvent('Permit', p_int_PermitID, p_int_AttendantID, p_dt_EventDateTime, p_int_StageID, v_Next,
      NULLIF(p_intReasonID, 0), p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID, p_ntxt_EventNotes, v_EventID);
    SELECT v_EventID;
  ELSE
    CALL perm_RecordPayment('Permit', p_int_PermitID, p_intEventID, p_int_AttendantID, p_int_PaymentTypeID, p_int_CardTypeID,
      p_nv_CardNumber, p_nv_ChequeNumber, p_nv_ReceiptNumber, p_nv_PayeeName, p_nv_AuthCode, p_nv_TRef, p_mon_PermitTotal,
      p_dtPaymentDate, v_PaymentID);
    UPDATE tbl_Permit SET mon_Balance = mon_Balance - COALESCE(p_mon_PermitTotal, 0),
      int_PreviousStageID = IF(v_Next <> int_StageID, int_StageID, int_PreviousStageID), int_StageID = v_Next
    WHERE int_PermitID = p_int_PermitID;
    UPDATE tbl_Event SET bit_Success = 1 WHERE int_EventID = p_intEventID;
    SELECT 'Permit payment recorded successfully';
  END IF;
END //

-- The effective grace period: 001 when p_dtEffectiveDate is not later than that of the organisation's latest one.
CREATE PROCEDURE GTKT_SP_AddPermitGracePeriod(p_intAttendantID INT, p_pstrDescCol VARCHAR(1000), p_pintEventTypeID INT,
  p_pintEventDescID INT, p_intGracePeriod INT, p_dtEffectiveDate DATETIME, p_intOrganisationID INT, p_pstrStatus VARCHAR(50),
  p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  IF EXISTS (SELECT 1 FROM tbl_PermitGracePeriod WHERE int_OrganisationID = p_intOrganisationID
             AND dt_EffectiveDate >= p_dtEffectiveDate) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  INSERT INTO tbl_PermitGracePeriod (int_OrganisationID, int_GracePeriod, dt_EffectiveDate, int_AttendantID)
  VALUES (p_intOrganisationID, p_intGracePeriod, p_dtEffectiveDate, p_intAttendantID);
  CALL core_RecordEvent('PermitGracePeriod', LAST_INSERT_ID(), p_intAttendantID, NOW(), NULL, NULL, NULL, p_pstrStatus,
    p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, NULL, NULL, v_EventID);
  SELECT 'Grace period saved successfully';
END //

-- A permit by its number for the external (CPMS) lookups; cancelled permits are not found.
CREATE PROCEDURE GTKT_SP_SearchPermitsNew(p_nv_PermitNumber VARCHAR(20), p_nv_LocaleID VARCHAR(20))
BEGIN
  SELECT p.int_PermitID, p.nv_PermitNumber, COALESCE(t.nv_PermitTypeName, '') AS nv_PermitTypeName, p.dt_Start AS dt_DateIssued,
    COALESCE(s.nv_StageName, '') AS nv_StageName, p.dt_End AS dt_ValidUntil, COALESCE(z.nv_ZoneName, '') AS nv_ZoneName,
    p.int_StageID, p.int_OrganisationID AS int_OrganisationId, t.bit_Renewable AS Renewable,
    COALESCE(t.bit_ProcessPayment, 0) AS ProcessPayment_ADWebSite, p.int_PermitTypeID,
    COALESCE(p.dt_DOA, p.dt_Start) AS dt_DateOfApplication
  FROM tbl_Permit p LEFT JOIN tbl_PermitType t ON t.int_PermitTypeID = p.int_PermitTypeID
    LEFT JOIN tbl_Stage s ON s.int_StageID = p.int_StageID LEFT JOIN tbl_PermitZone z ON z.int_PermitZoneID = p.int_PermitZoneID
  WHERE p.nv_PermitNumber = p_nv_PermitNumber AND p.bit_Cancelled = 0;
END //

-- The renewal fee of a permit (its type's renewal cost).
CREATE PROCEDURE GTKT_SP_PermitPaymentCalculation_Renew(p_nvOperation VARCHAR(100), p_intPermitID BIGINT, p_nv_LocaleID VARCHAR(20))
BEGIN
  SELECT t.mon_RenewalCost AS monTotalPayment
  FROM tbl_Permit p JOIN tbl_PermitType t ON t.int_PermitTypeID = p.int_PermitTypeID
  WHERE p.int_PermitID = p_intPermitID AND p_nvOperation = 'GetRenewPermitCalculation';
END //

-- The dates of a renewal: from the day after the permit ends (or today, once it has ended) for its type's duration.
CREATE PROCEDURE GTKT_SP_PermitRenewalStartEnd(p_int_PermitID BIGINT)
BEGIN
  SELECT v.RenewalStart, DATE_ADD(v.RenewalStart, INTERVAL v.Months MONTH) - INTERVAL 1 DAY AS ValidUntil
  FROM (SELECT GREATEST(DATE(p.dt_End) + INTERVAL 1 DAY, CURDATE()) AS RenewalStart, COALESCE(t.int_DurationMonths, 12) AS Months
        FROM tbl_Permit p LEFT JOIN tbl_PermitType t ON t.int_PermitTypeID = p.int_PermitTypeID
        WHERE p.int_PermitID = p_int_PermitID) v;
END //

-- Live permits of a vehicle registration (the permit's registration or its vehicle details), with the grace period
-- in force for the permit's organisation.
CREATE PROCEDURE GTKT_SP_SearchPermitsByPlateDetails(p_nv_VehicleReg VARCHAR(20), p_intVehicleCountryID BIGINT,
  p_intVehicleCategoryID BIGINT, p_intVehicleTypeID BIGINT, p_nvLocaleId VARCHAR(10), p_nvOperation VARCHAR(200))
BEGIN
  SELECT p.nv_PermitNumber, COALESCE(t.nv_PermitTypeName, '') AS nv_PermitTypeName, p.dt_Start AS dt_DateIssued,
    p.dt_End AS dt_ValidUntil, COALESCE(s.nv_StageName, '') AS nv_StageName, p.int_StageID,
    COALESCE(z.nv_ZoneName, '') AS nv_zoneName, COALESCE(t.bit_Renewable, 0) AS bit_Renewable, p.int_PermitID,
    COALESCE(t.bit_ProcessPayment, 0) AS bit_processPayment, p.int_PermitTypeID,
    COALESCE((SELECT g.int_GracePeriod FROM tbl_PermitGracePeriod g WHERE g.int_OrganisationID = p.int_OrganisationID
              AND g.dt_EffectiveDate <= NOW() ORDER BY g.dt_EffectiveDate DESC LIMIT 1), 0) AS int_GracePeriod
  FROM tbl_Permit p LEFT JOIN tbl_PermitType t ON t.int_PermitTypeID = p.int_PermitTypeID
    LEFT JOIN tbl_Stage s ON s.int_StageID = p.int_StageID LEFT JOIN tbl_PermitZone z ON z.int_PermitZoneID = p.int_PermitZoneID
  WHERE p.bit_Cancelled = 0 AND COALESCE(s.bit_FinishState, 0) = 0
    AND (p.nv_VRM = p_nv_VehicleReg OR FIND_IN_SET(p_nv_VehicleReg, REPLACE(p.nt_VehicleDetails, ' ', '')) > 0)
  ORDER BY p.int_PermitID;
END //

-- 001: one of the listed books (comma-separated numbers) is on a sale already.
CREATE PROCEDURE perm_CheckBooksFree(p_Books TEXT)
BEGIN
  IF EXISTS (SELECT 1 FROM tbl_ScratchCardBook WHERE int_ScratchCardSaleID IS NOT NULL
             AND FIND_IN_SET(nv_BookNumber, REPLACE(p_Books, ' ', '')) > 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
END //

-- Puts the listed books (comma-separated numbers) on a sale.
CREATE PROCEDURE perm_SellBooks(p_SaleID INT, p_Books TEXT)
BEGIN
  DECLARE v_Rest TEXT DEFAULT CONCAT(REPLACE(COALESCE(p_Books, ''), ' ', ''), ',');
  DECLARE v_Book VARCHAR(50);
  WHILE v_Rest <> '' DO
    SET v_Book = SUBSTRING_INDEX(v_Rest, ',', 1);
    SET v_Rest = SUBSTRING(v_Rest, CHAR_LENGTH(v_Book) + 2);
    IF v_Book <> '' THEN
      INSERT INTO tbl_ScratchCardBook (nv_BookNumber, int_ScratchCardSaleID, int_StageID) VALUES (v_Book, p_SaleID, 710)
        ON DUPLICATE KEY UPDATE int_ScratchCardSaleID = p_SaleID, int_StageID = 710;
    END IF;
  END WHILE;
END //

-- Sells scratch-card books (p_nvScratchCardBooks) to a contact at p_intStageId; returns "saleID~message".
-- 002|text: the sales number is in use; 001: a book is sold already.
CREATE PROCEDURE GTKT_SP_AddScratchCard(p_intAttendantID INT, p_intStageId INT, p_dtDateIssued DATETIME, p_ntxtNotes TEXT,
  p_intReasonId INT, p_nvLocaleID VARCHAR(20), p_strOperation VARCHAR(100), p_intNumberofBooks INT, p_nvName VARCHAR(1000),
  p_intScratchCardTypeID INT, p_intOrganisationID INT, p_intContactID INT, p_isPaid INT, p_monBalance DECIMAL(19,4),
  p_monTotal DECIMAL(19,4), p_nvScratchCardBooks VARCHAR(1000), p_nvScratchSalesNumber VARCHAR(50), p_nvDocumentList VARCHAR(200))
BEGIN
  DECLARE v_ID INT;
  DECLARE v_EventID BIGINT;
  IF EXISTS (SELECT 1 FROM tbl_ScratchCardSale WHERE nv_SalesNumber = p_nvScratchSalesNumber) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002|The scratch card sales number is already in use.';
  END IF;
  CALL perm_CheckBooksFree(p_nvScratchCardBooks);
  INSERT INTO tbl_ScratchCardSale (nv_SalesNumber, nv_Name, int_OrganisationID, int_ScratchCardTypeID, int_ContactID, int_StageID,
    int_BookCount, mon_Total, mon_Balance, bit_Paid, dt_Issued, nv_DocumentList)
  VALUES (p_nvScratchSalesNumber, p_nvName, p_intOrganisationID, p_intScratchCardTypeID, NULLIF(p_intContactID, 0), p_intStageId,
    COALESCE(p_intNumberofBooks, 0), COALESCE(p_monTotal, 0), COALESCE(p_monBalance, 0), COALESCE(p_isPaid, 0) <> 0,
    COALESCE(p_dtDateIssued, NOW()), p_nvDocumentList);
  SET v_ID = LAST_INSERT_ID();
  CALL perm_SellBooks(v_ID, p_nvScratchCardBooks);
  CALL core_RecordEvent('ScratchCardSale', v_ID, p_intAttendantID, NOW(), NULL, p_intStageId, p_intReasonId, 'Open',
    COALESCE(p_strOperation, 'AddScratchCard'), NULL, NULL, NULL, p_ntxtNotes, v_EventID);
  SELECT CONCAT(v_ID, '~Scratch cards added successfully');
END //

-- Issues scratch-card permit books (p_ntxt_BookSeries) as a new sale, optionally for a permit; returns ResultMessage
-- and SalesId. 001: a book is sold already; 002: the permit is cancelled or not at p_intStageId.
CREATE PROCEDURE GTKT_SP_IssueScratchCardPermit(p_intPermitID INT, p_strNotes TEXT, p_dtEventDateTime DATETIME, p_intStageId INT,
  p_intReasonID INT, p_intAttendantID INT, p_intEventTypeId INT, p_intEventDescId INT, p_bitOverrideAddressQuota TINYINT,
  p_intBookCount INT, p_monSuggestedCost DECIMAL(19,4), p_int_ScratchCardTypeID INT, p_int_ScratchCardZoneID INT,
  p_ntxt_BookSeries TEXT, p_intContactID INT, p_pintOrganisationID INT, p_intCountIssuedToThisAddress INT, p_nvLocaleId VARCHAR(10))
BEGIN
  DECLARE v_ID INT;
  DECLARE v_EventID BIGINT;
  IF p_intPermitID IS NOT NULL AND NOT EXISTS (SELECT 1 FROM tbl_Permit WHERE int_PermitID = p_intPermitID
      AND bit_Cancelled = 0 AND int_StageID = p_intStageId) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL perm_CheckBooksFree(p_ntxt_BookSeries);
  INSERT INTO tbl_ScratchCardSale (int_OrganisationID, int_ScratchCardTypeID, int_ScratchCardZoneID, int_ContactID, int_PermitID,
    int_StageID, int_BookCount, mon_Total, mon_Balance, dt_Issued)
  VALUES (p_pintOrganisationID, p_int_ScratchCardTypeID, p_int_ScratchCardZoneID, p_intContactID, p_intPermitID, 710,
    COALESCE(p_intBookCount, 0), COALESCE(p_monSuggestedCost, 0), COALESCE(p_monSuggestedCost, 0), COALESCE(p_dtEventDateTime, NOW()));
  SET v_ID = LAST_INSERT_ID();
  CALL perm_SellBooks(v_ID, p_ntxt_BookSeries);
  CALL core_RecordEvent('ScratchCardSale', v_ID, p_intAttendantID, p_dtEventDateTime, NULL, 710, p_intReasonID, 'Open',
    'IssueScratchCardPermit', p_intEventTypeId, p_intEventDescId, NULL, p_strNotes, v_EventID);
  SELECT 'Scratch card permit issued successfully' AS ResultMessage, CAST(v_ID AS CHAR) AS SalesId;
END //

-- Contact details of a scratch-card sale; returns the sale id.
CREATE PROCEDURE GTKT_SP_ScarchCardPermitEdit(p_intAttendantID INT, p_intScratchCardSaleID INT, p_strContactName VARCHAR(100),
  p_strContactAddr1 VARCHAR(100), p_strContactAddr2 VARCHAR(100), p_strContactAddr3 VARCHAR(100), p_strContactAddr4 VARCHAR(100),
  p_strContactAddr5 VARCHAR(100), p_strContactPostCode VARCHAR(100), p_strContactCountry VARCHAR(100),
  p_strContactPhone VARCHAR(100), p_strNotes TEXT, p_intContactDetails INT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL perm_Action('ScratchCardSale', p_intScratchCardSaleID, NULL, NULL, p_intAttendantID, NOW(), p_strNotes, NULL, 'Open',
    'EditScratchCardPermit', NULL, NULL, NULL, v_EventID);
  UPDATE tbl_ScratchCardSale SET nv_ContactName = p_strContactName, nv_ContactAddr1 = p_strContactAddr1,
    nv_ContactAddr2 = p_strContactAddr2, nv_ContactAddr3 = p_strContactAddr3, nv_ContactAddr4 = p_strContactAddr4,
    nv_ContactAddr5 = p_strContactAddr5, nv_ContactPostCode = p_strContactPostCode, nv_ContactCountry = p_strContactCountry,
    nv_ContactPhone = p_strContactPhone, int_ContactID = COALESCE(NULLIF(p_intContactDetails, 0), int_ContactID)
  WHERE int_ScratchCardSaleID = p_intScratchCardSaleID;
  SELECT p_intScratchCardSaleID;
END //

-- The two phases of a scratch-card sale's payment (PayScratchCard and PayScratchCardPermit): the event entry checks the
-- sale is at p_StageID (001), records the event and returns its id; the payment entry records the payment against
-- that event, lowers the balance, and once it is paid moves the sale to 'Scratch cards paid' (711).
CREATE PROCEDURE perm_PaySale(p_EventEntry TINYINT, p_SaleID INT, p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT,
  p_PaymentTypeID INT, p_CardTypeID INT, p_CardNumber VARCHAR(20), p_ChequeNumber VARCHAR(20), p_ReceiptNumber VARCHAR(20),
  p_PayeeName VARCHAR(70), p_Total DECIMAL(19,4), p_StageID INT, p_EventID INT, p_AuthCode VARCHAR(50), p_TRef VARCHAR(50),
  p_Desc VARCHAR(100))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  DECLARE v_Balance DECIMAL(19,4);
  IF p_EventEntry THEN
    CALL perm_Action('ScratchCardSale', p_SaleID, p_StageID, NULL, p_AttendantID, p_EventDateTime, p_Notes, NULL, 'Open',
      p_Desc, NULL, NULL, NULL, v_EventID);
    SELECT v_EventID;
  ELSE
    IF COALESCE(perm_StageOf('ScratchCardSale', p_SaleID), -1) <> p_StageID THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
    END IF;
    SELECT mon_Balance - COALESCE(p_Total, 0) INTO v_Balance FROM tbl_ScratchCardSale WHERE int_ScratchCardSaleID = p_SaleID;
    IF v_Balance <= 0 AND p_StageID <> 711 THEN
      CALL core_CheckNextStage(p_StageID, 711);
    END IF;
    CALL perm_RecordPayment('ScratchCardSale', p_SaleID, p_EventID, p_AttendantID, p_PaymentTypeID, p_CardTypeID, p_CardNumber,
      p_ChequeNumber, p_ReceiptNumber, p_PayeeName, p_AuthCode, p_TRef, p_Total, NOW(), v_PaymentID);
    UPDATE tbl_ScratchCardSale SET mon_Balance = v_Balance, bit_Paid = (v_Balance <= 0), int_StageID = IF(v_Balance <= 0, 711, int_StageID)
    WHERE int_ScratchCardSaleID = p_SaleID;
    UPDATE tbl_Event SET bit_Success = 1, int_ToStageID = IF(v_Balance <= 0, 711, p_StageID) WHERE int_EventID = p_EventID;
    SELECT 'Scratch card payment recorded successfully';
  END IF;
END //

-- 001: the sale is no longer at p_int_StageID. See perm_PaySale.
CREATE PROCEDURE GTKT_SP_PayScratchCard(p_int_ScratchCardSaleID INT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_ntxt_EventNotes TEXT, p_int_PaymentTypeID INT, p_nv_CardNumber VARCHAR(20), p_int_CardTypeID INT,
  p_nv_ReceiptNumber VARCHAR(20), p_nv_ChequeNumber VARCHAR(20), p_nv_PayeeName VARCHAR(70), p_mon_TotalCost DECIMAL(19,4),
  p_int_StageID INT, p_nv_Operation VARCHAR(100), p_intEventID INT, p_nv_AuthCode VARCHAR(50), p_nv_TRef VARCHAR(50),
  p_nvLocaleID VARCHAR(20))
BEGIN
  CALL perm_PaySale(p_nv_Operation = 'PayScratchCardEventEntry', p_int_ScratchCardSaleID, p_int_AttendantID, p_dt_EventDateTime,
    p_ntxt_EventNotes, p_int_PaymentTypeID, p_int_CardTypeID, p_nv_CardNumber, p_nv_ChequeNumber, p_nv_ReceiptNumber,
    p_nv_PayeeName, p_mon_TotalCost, p_int_StageID, p_intEventID, p_nv_AuthCode, p_nv_TRef, 'PayScratchCard');
END //

-- 001: the sale is no longer at p_int_StageID. See perm_PaySale.
CREATE PROCEDURE GTKT_SP_PayScratchCardPermit(p_int_ScratchCardSaleID INT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_ntxt_EventNotes TEXT, p_int_PaymentTypeID INT, p_nv_CardNumber VARCHAR(20), p_int_CardTypeID INT,
  p_nv_ReceiptNumber VARCHAR(20), p_nv_ChequeNumber VARCHAR(20), p_nv_PayeeName VARCHAR(70), p_mon_TotalCost DECIMAL(19,4),
  p_int_StageID INT, p_nv_Operation VARCHAR(100), p_intEventID INT, p_nv_AuthCode VARCHAR(50), p_nv_TRef VARCHAR(50))
BEGIN
  CALL perm_PaySale(p_nv_Operation = 'PayScratchCardPermitEventEntry', p_int_ScratchCardSaleID, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_PaymentTypeID, p_int_CardTypeID, p_nv_CardNumber, p_nv_ChequeNumber,
    p_nv_ReceiptNumber, p_nv_PayeeName, p_mon_TotalCost, p_int_StageID, p_intEventID, p_nv_AuthCode, p_nv_TRef,
    'PayScratchCardPermit');
END //

-- Takes the listed books (comma-separated book ids) of a sale back: p_ToStage 720 (returned to stock) or 713
-- (revoked); when no book is left on the sale, it moves to p_SaleStage. 001: the sale is not at p_StageID.
CREATE PROCEDURE perm_TakeBooksBack(p_SaleID INT, p_StageID INT, p_Books VARCHAR(2000), p_ToStage INT, p_SaleStage INT,
  p_AttendantID INT, p_Notes TEXT, p_ReasonID INT, p_Status VARCHAR(20), p_Desc VARCHAR(1000), p_EventTypeID INT,
  p_EventDescID INT, OUT p_EventID BIGINT)
BEGIN
  DECLARE v_Left INT;
  IF COALESCE(perm_StageOf('ScratchCardSale', p_SaleID), -1) <> p_StageID THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  SELECT COUNT(*) INTO v_Left FROM tbl_ScratchCardBook WHERE int_ScratchCardSaleID = p_SaleID AND int_StageID <> 713
    AND FIND_IN_SET(int_BookID, REPLACE(p_Books, ' ', '')) = 0;
  CALL perm_Action('ScratchCardSale', p_SaleID, p_StageID, IF(v_Left = 0, p_SaleStage, NULL), p_AttendantID, NOW(), p_Notes,
    p_ReasonID, p_Status, p_Desc, p_EventTypeID, p_EventDescID, NULL, p_EventID);
  UPDATE tbl_ScratchCardBook SET int_StageID = p_ToStage, int_ScratchCardSaleID = IF(p_ToStage = 720, NULL, int_ScratchCardSaleID)
  WHERE int_ScratchCardSaleID = p_SaleID AND int_StageID <> 713 AND FIND_IN_SET(int_BookID, REPLACE(p_Books, ' ', '')) > 0;
  UPDATE tbl_ScratchCardSale SET int_BookCount = v_Left WHERE int_ScratchCardSaleID = p_SaleID;
END //

-- Books returned from a sale, with a refund when p_bitPayment. 001: the sale is no longer at p_intStageId.
CREATE PROCEDURE GTKT_SP_ReturnScratchCardBooks(p_intAttendantID INT, p_intScratchCardSaleID INT, p_strNotes TEXT,
  p_intReasonID INT, p_nvStatus VARCHAR(20), p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT,
  p_intStageId INT, p_intNoOfBooksReturned INT, p_nvCollectBooksID VARCHAR(2000), p_monRefundAmount DECIMAL(19,4),
  p_bitPayment TINYINT)
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  CALL perm_TakeBooksBack(p_intScratchCardSaleID, p_intStageId, p_nvCollectBooksID, 720, 712, p_intAttendantID, p_strNotes,
    p_intReasonID, p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, v_EventID);
  IF p_bitPayment AND p_monRefundAmount <> 0 THEN
    CALL perm_RecordPayment('ScratchCardSale', p_intScratchCardSaleID, v_EventID, p_intAttendantID, NULL, NULL, NULL, NULL,
      NULL, NULL, NULL, NULL, -p_monRefundAmount, NOW(), v_PaymentID);
  END IF;
  SELECT 'Scratch card books returned successfully';
END //

-- Books of a sale revoked. 001: the sale is no longer at p_intStageId (revoked by another user).
CREATE PROCEDURE GTKT_SP_RevokePermitScratchCardBooks(p_intAttendantID INT, p_intScratchCardSaleID INT, p_strNotes TEXT,
  p_intReasonID INT, p_nvStatus VARCHAR(20), p_nvDesc VARCHAR(1000), p_intEventTypeID INT, p_intEventDescID INT,
  p_intStageId INT, p_intNoOfBooksReturned INT, p_nvCollectBooksID VARCHAR(2000), p_bitPayment TINYINT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL perm_TakeBooksBack(p_intScratchCardSaleID, p_intStageId, p_nvCollectBooksID, 713, 713, p_intAttendantID, p_strNotes,
    p_intReasonID, p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, v_EventID);
  SELECT 'Scratch card books revoked successfully';
END //

-- A prepay card with its first payment; returns ResultMessage and eCardID. A card number in use is refused.
CREATE PROCEDURE GTKT_SP_AddPrePayCard(p_nveCardNumber VARCHAR(50), p_intOrganisationID INT, p_intStageID INT,
  p_monAdditionalCharges DECIMAL(19,4), p_monAdditionalTaxCharges DECIMAL(19,4), p_monAmount DECIMAL(19,4),
  p_monBalance DECIMAL(19,4), p_intAttendantID INT, p_strNotes TEXT, p_inteCardTypeID INT, p_Name VARCHAR(200),
  p_Phone VARCHAR(50), p_Nationality VARCHAR(100), p_Language VARCHAR(100), p_intPaymentTypeID INT, p_nvCarNumber VARCHAR(20),
  p_nvAuthCode VARCHAR(50), p_nvChequeNumber VARCHAR(20), p_intSourceTypeID INT, p_nvLocaleID VARCHAR(10),
  p_intCardTypeID INT, p_dtPaymentDate DATETIME, p_intLocationID INT)
BEGIN
  DECLARE v_ID INT;
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  IF EXISTS (SELECT 1 FROM tbl_PrePayCard WHERE nv_eCardNumber = p_nveCardNumber) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'This prepay card number is already in use.';
  END IF;
  INSERT INTO tbl_PrePayCard (nv_eCardNumber, int_OrganisationID, int_eCardTypeID, int_StageID, mon_AdditionalCharges,
    mon_AdditionalTaxCharges, mon_Amount, mon_Balance, nv_Name, nv_Phone, nv_Nationality, nv_Language)
  VALUES (p_nveCardNumber, p_intOrganisationID, p_inteCardTypeID, p_intStageID, COALESCE(p_monAdditionalCharges, 0),
    COALESCE(p_monAdditionalTaxCharges, 0), COALESCE(p_monAmount, 0), COALESCE(p_monBalance, 0), p_Name, p_Phone,
    p_Nationality, p_Language);
  SET v_ID = LAST_INSERT_ID();
  CALL core_RecordEvent('PrePayCard', v_ID, p_intAttendantID, NOW(), NULL, p_intStageID, NULL, 'Open', 'AddPrePayCard',
    NULL, NULL, NULL, p_strNotes, v_EventID);
  CALL perm_RecordPayment('PrePayCard', v_ID, v_EventID, p_intAttendantID, p_intPaymentTypeID, p_intCardTypeID, p_nvCarNumber,
    p_nvChequeNumber, NULL, p_Name, p_nvAuthCode, NULL,
    COALESCE(p_monAmount, 0) + COALESCE(p_monAdditionalCharges, 0) + COALESCE(p_monAdditionalTaxCharges, 0), p_dtPaymentDate, v_PaymentID);
  SELECT 'Prepay card added successfully' AS ResultMessage, v_ID AS eCardID;
END //

-- Undoes a prepay card: it moves to p_intNextStageId (100 when not allowed, so an undone card can't be undone
-- again), is cancelled and its payments are undone.
CREATE PROCEDURE GTKT_SP_UndoPrePaidCard(p_inteCardID INT, p_intAttendantID INT, p_strNotes TEXT, p_intNextStageId INT,
  p_intReasonId INT, p_pstrStatus VARCHAR(50), p_pstrDescCol VARCHAR(200), p_pintEventDescID INT, p_pintEventTypeID INT,
  p_intOperationID INT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL perm_Action('PrePayCard', p_inteCardID, NULL, p_intNextStageId, p_intAttendantID, NOW(), p_strNotes, p_intReasonId,
    p_pstrStatus, p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  UPDATE tbl_PrePayCard SET bit_Cancelled = 1 WHERE int_eCardID = p_inteCardID;
  UPDATE tbl_PermitPayment SET bit_Undone = 1 WHERE nv_ObjectType = 'PrePayCard' AND int_ObjectID = p_inteCardID;
  SELECT 'Prepaid card undone successfully';
END //

-- A recharge card with its first payment; returns ResultMessage, eCardID and PaymentID. A card number in use is refused.
CREATE PROCEDURE GTKT_SP_RC_AddRechargeCard(p_nvCardNumber VARCHAR(50), p_intOrganisationID INT, p_intStageID INT,
  p_monAdditionalCharges DECIMAL(19,4), p_monAdditionalTaxCharges DECIMAL(19,4), p_monAmount DECIMAL(19,4),
  p_monBalance DECIMAL(19,4), p_intAttendantID INT, p_strNotes TEXT, p_inteCardTypeID INT, p_Name VARCHAR(200),
  p_Phone VARCHAR(50), p_Nationality VARCHAR(100), p_Language VARCHAR(100), p_intPaymentTypeID INT, p_nvCarNumber VARCHAR(20),
  p_nvAuthCode VARCHAR(50), p_nvChequeNumber VARCHAR(20), p_nvLocaleID VARCHAR(10), p_intCardTypeID INT,
  p_dtPaymentDate DATETIME, p_intLocationID INT, p_dtCardExpiryDate VARCHAR(20), p_nvCardCVC VARCHAR(30),
  p_nvEmirateID VARCHAR(50), p_nvInfoCommResponse VARCHAR(1000), p_isSuccess TINYINT)
BEGIN
  DECLARE v_ID INT;
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  IF EXISTS (SELECT 1 FROM tbl_RechargeCard WHERE nv_CardNumber = p_nvCardNumber) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'This recharge card number is already in use.';
  END IF;
  INSERT INTO tbl_RechargeCard (nv_CardNumber, int_OrganisationID, int_RechargeCardTypeID, int_StageID, mon_AdditionalCharges,
    mon_AdditionalTaxCharges, mon_Amount, mon_Balance, nv_Name, nv_Phone, nv_Nationality, nv_Language, nv_CardExpiry,
    nv_CardCVC, nv_EmirateID, nv_InfoCommResponse)
  VALUES (p_nvCardNumber, p_intOrganisationID, p_inteCardTypeID, p_intStageID, COALESCE(p_monAdditionalCharges, 0),
    COALESCE(p_monAdditionalTaxCharges, 0), COALESCE(p_monAmount, 0), COALESCE(p_monBalance, 0), p_Name, p_Phone,
    p_Nationality, p_Language, p_dtCardExpiryDate, p_nvCardCVC, p_nvEmirateID, p_nvInfoCommResponse);
  SET v_ID = LAST_INSERT_ID();
  CALL core_RecordEvent('RechargeCard', v_ID, p_intAttendantID, NOW(), NULL, p_intStageID, NULL, 'Open', 'AddRechargeCard',
    NULL, NULL, NULL, p_strNotes, v_EventID);
  CALL perm_RecordPayment('RechargeCard', v_ID, v_EventID, p_intAttendantID, p_intPaymentTypeID, p_intCardTypeID, p_nvCarNumber,
    p_nvChequeNumber, NULL, p_Name, p_nvAuthCode, NULL,
    COALESCE(p_monAmount, 0) + COALESCE(p_monAdditionalCharges, 0) + COALESCE(p_monAdditionalTaxCharges, 0), p_dtPaymentDate, v_PaymentID);
  SELECT 'Recharge card added successfully' AS ResultMessage, v_ID AS eCardID, v_PaymentID AS PaymentID;
END //

-- Moves a recharge card to p_NextStageID (100 when not allowed), sets it active or not (NULL leaves it) and keeps
-- the card system's response. Shared by activate, deactivate and undo.
CREATE PROCEDURE perm_RechargeCardAction(p_CardID INT, p_NextStageID INT, p_Active TINYINT, p_Cancel TINYINT,
  p_AttendantID INT, p_Notes TEXT, p_ReasonID INT, p_Status VARCHAR(50), p_Desc VARCHAR(200), p_EventDescID INT,
  p_EventTypeID INT, p_OperationID INT, p_InfoCommResponse VARCHAR(1000))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL perm_Action('RechargeCard', p_CardID, NULL, p_NextStageID, p_AttendantID, NOW(), p_Notes, p_ReasonID, p_Status, p_Desc,
    p_EventTypeID, p_EventDescID, p_OperationID, v_EventID);
  UPDATE tbl_RechargeCard SET bit_Active = COALESCE(p_Active, bit_Active), bit_Cancelled = p_Cancel,
    nv_InfoCommResponse = COALESCE(p_InfoCommResponse, nv_InfoCommResponse)
  WHERE int_RechargeCardID = p_CardID;
END //

CREATE PROCEDURE GTKT_SP_RC_ActivateCard(p_intCardID INT, p_intAttendantID INT, p_strNotes TEXT, p_intNextStageId INT,
  p_intReasonId INT, p_pstrStatus VARCHAR(50), p_pstrDescCol VARCHAR(200), p_pintEventDescID INT, p_pintEventTypeID INT,
  p_intOperationID INT, p_nvLocaleID VARCHAR(10), p_nvInfoCommResponse VARCHAR(1000), p_isSuccess TINYINT)
BEGIN
  CALL perm_RechargeCardAction(p_intCardID, p_intNextStageId, COALESCE(p_isSuccess, 1), 0, p_intAttendantID, p_strNotes,
    p_intReasonId, p_pstrStatus, p_pstrDescCol, p_pintEventDescID, p_pintEventTypeID, p_intOperationID, p_nvInfoCommResponse);
  SELECT 'Recharge card activated successfully';
END //

CREATE PROCEDURE GTKT_SP_RC_DeActivateCard(p_intCardID INT, p_intAttendantID INT, p_strNotes TEXT, p_intNextStageId INT,
  p_intReasonId INT, p_pstrStatus VARCHAR(50), p_pstrDescCol VARCHAR(200), p_pintEventDescID INT, p_pintEventTypeID INT,
  p_intOperationID INT, p_nvLocaleID VARCHAR(10), p_nvInfoCommResponse VARCHAR(1000), p_isSuccess TINYINT)
BEGIN
  CALL perm_RechargeCardAction(p_intCardID, p_intNextStageId, IF(COALESCE(p_isSuccess, 1), 0, NULL), 0, p_intAttendantID,
    p_strNotes, p_intReasonId, p_pstrStatus, p_pstrDescCol, p_pintEventDescID, p_pintEventTypeID, p_intOperationID,
    p_nvInfoCommResponse);
  SELECT 'Recharge card deactivated successfully';
END //

-- Undoes a recharge card: moved on, cancelled, inactive, its payments undone.
CREATE PROCEDURE GTKT_SP_RC_UndoCard(p_intCardID INT, p_intAttendantID INT, p_strNotes TEXT, p_intNextStageId INT,
  p_intReasonId INT, p_pstrStatus VARCHAR(50), p_pstrDescCol VARCHAR(200), p_pintEventDescID INT, p_pintEventTypeID INT,
  p_intOperationID INT, p_nvLocaleID VARCHAR(10), p_nvInfoCommResponse VARCHAR(1000), p_isSuccess TINYINT)
BEGIN
  CALL perm_RechargeCardAction(p_intCardID, p_intNextStageId, 0, 1, p_intAttendantID, p_strNotes, p_intReasonId, p_pstrStatus,
    p_pstrDescCol, p_pintEventDescID, p_pintEventTypeID, p_intOperationID, p_nvInfoCommResponse);
  UPDATE tbl_PermitPayment SET bit_Undone = 1 WHERE nv_ObjectType = 'RechargeCard' AND int_ObjectID = p_intCardID;
  SELECT 'Recharge card undone successfully';
END //

-- Changes how one payment of a recharge card was made. The payment must be the card's and not undone.
CREATE PROCEDURE GTKT_SP_RC_ModifyModeOfPayment(p_intObjectID INT, p_intAttendantID INT, p_intPaymentTypeID INT,
  p_nvCardNumber VARCHAR(20), p_intCardTypeID INT, p_nvChequeNumber VARCHAR(20), p_nvAuthCode VARCHAR(20),
  p_intEventDescID INT, p_intEventTypeID INT, p_nvLocaleID VARCHAR(10), p_intPaymentID INT, p_strNotes VARCHAR(1000),
  p_intReasonId INT, p_intOperationID INT)
BEGIN
  DECLARE v_EventID BIGINT;
  IF NOT EXISTS (SELECT 1 FROM tbl_PermitPayment WHERE int_PaymentID = p_intPaymentID AND nv_ObjectType = 'RechargeCard'
                 AND int_ObjectID = p_intObjectID AND bit_Undone = 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'This payment is not a payment of this recharge card.';
  END IF;
  CALL perm_Action('RechargeCard', p_intObjectID, NULL, NULL, p_intAttendantID, NOW(), p_strNotes, p_intReasonId, 'Open',
    'ModifyModeOfPayment', p_intEventTypeID, p_intEventDescID, p_intOperationID, v_EventID);
  UPDATE tbl_PermitPayment SET int_PaymentTypeID = p_intPaymentTypeID, nv_CardNumber = p_nvCardNumber,
    int_CardTypeID = NULLIF(p_intCardTypeID, 0), nv_ChequeNumber = p_nvChequeNumber, nv_AuthCode = p_nvAuthCode
  WHERE int_PaymentID = p_intPaymentID;
  SELECT 'Mode of payment modified successfully';
END //

-- A top-up of a recharge card: the payment is recorded and the balance raised; returns ResultMessage and intPaymentID.
CREATE PROCEDURE GTKT_SP_RC_AddTopUp(p_intRechargeCardID INT, p_intAttendantID INT, p_monTopUpAmount DECIMAL(19,4),
  p_intPaymentTypeID INT, p_nvCardNumber VARCHAR(20), p_intCardTypeID INT, p_nvChequeNumber VARCHAR(20), p_nvAuthCode VARCHAR(50),
  p_intEventDescID INT, p_intEventTypeID INT, p_nvLocaleID VARCHAR(10), p_strNotes TEXT, p_nvMobileNumber VARCHAR(50),
  p_isSuccess TINYINT, p_nvInfoCommResponse VARCHAR(1000))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  CALL perm_Action('RechargeCard', p_intRechargeCardID, NULL, NULL, p_intAttendantID, NOW(), p_strNotes, NULL, 'Open',
    'AddRechargeCardTopUp', p_intEventTypeID, p_intEventDescID, NULL, v_EventID);
  CALL perm_RecordPayment('RechargeCard', p_intRechargeCardID, v_EventID, p_intAttendantID, p_intPaymentTypeID, p_intCardTypeID,
    p_nvCardNumber, p_nvChequeNumber, NULL, NULL, p_nvAuthCode, NULL, p_monTopUpAmount, NOW(), v_PaymentID);
  UPDATE tbl_RechargeCard SET mon_Balance = mon_Balance + COALESCE(p_monTopUpAmount, 0),
    nv_Phone = COALESCE(p_nvMobileNumber, nv_Phone), nv_InfoCommResponse = COALESCE(p_nvInfoCommResponse, nv_InfoCommResponse)
  WHERE int_RechargeCardID = p_intRechargeCardID;
  SELECT 'Recharge card topped up successfully' AS ResultMessage, v_PaymentID AS intPaymentID;
END //

-- Cards added between p_dtFrom and p_dtTo that the card system did not white-list are reset to be sent again;
-- returns how many.
CREATE PROCEDURE GTKT_SP_RC_ResetNotWhiteListed(p_intAttendantID INT, p_strNotes VARCHAR(1000), p_intReasonId INT,
  p_nvLocaleID VARCHAR(10), p_dtFrom DATETIME, p_dtTo DATETIME)
BEGIN
  DECLARE v_Count INT;
  INSERT INTO tbl_Event (nv_ObjectType, int_ObjectID, int_AttendantID, dt_EventDateTime, int_FromStageID, int_ToStageID,
    int_ReasonID, nv_Status, nv_Desc)
  SELECT 'RechargeCard', int_RechargeCardID, p_intAttendantID, NOW(), int_StageID, int_StageID, p_intReasonId, 'Open',
    'ResetNotWhiteListed'
  FROM tbl_RechargeCard WHERE bit_NotWhiteListed = 1 AND bit_Cancelled = 0 AND dt_Created BETWEEN p_dtFrom AND p_dtTo;
  UPDATE tbl_RechargeCard SET bit_NotWhiteListed = 0, nv_InfoCommResponse = NULL
  WHERE bit_NotWhiteListed = 1 AND bit_Cancelled = 0 AND dt_Created BETWEEN p_dtFrom AND p_dtTo;
  SET v_Count = ROW_COUNT();
  SELECT CONCAT(v_Count, ' recharge card(s) reset');
END //

DELIMITER ;
