-- Payments, charges, refunds and the suspense account: payment and card types, the card-gateway settings,
-- the payments of tickets and permits (counter, card, kiosk/ADP, web), the suspense account, receipts and the
-- web payment releases; and the procedures of the payment jobs.
USE torriza_council;

ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS nv_LocationName VARCHAR(200);
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS nv_OffenceDescription VARCHAR(400);
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS nv_Latitude VARCHAR(50);
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS nv_Longitude VARCHAR(50);

-- bit_None marks the "None" entry that the ...NoNone lookups leave out.
CREATE TABLE tbl_PaymentType (
  int_PaymentTypeID INT PRIMARY KEY,
  nv_PaymentType VARCHAR(100) NOT NULL,
  bit_None TINYINT NOT NULL DEFAULT 0
);

-- nv_Symbol is the card type the gateways are sent (BO_Payment.getCartTypeSymbolByID).
CREATE TABLE tbl_CardType (
  int_CardTypeID INT PRIMARY KEY,
  nv_CardType VARCHAR(100) NOT NULL,
  nv_Symbol VARCHAR(50) NOT NULL
);

-- The card gateway of an organisation by processor name (the ProcessorName setting, or 'Realex-HPP').
CREATE TABLE tbl_PaymentProcessor (
  int_ProcessorID INT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT NOT NULL,
  nv_ProcessorName VARCHAR(50) NOT NULL,
  nv_PaymentServerUrl VARCHAR(400), nv_PayUrl VARCHAR(400), nv_MerchantID VARCHAR(100), nv_AccountLogon VARCHAR(100),
  nv_SharedSecret VARCHAR(100), nv_LocationName VARCHAR(200), nv_CustomerName VARCHAR(200), nv_CurrencyCode VARCHAR(10),
  int_VerificationTimeout INT NOT NULL DEFAULT 30, int_SmallestUnit INT NOT NULL DEFAULT 1,
  nv_normalPassword VARCHAR(100), nv_rebatePassword VARCHAR(100)
);

-- Payments (and refunds/reversals as negative amounts) of tickets and permits; nv_Source says where one came from.
CREATE TABLE tbl_Payment (
  int_PaymentID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_EventID BIGINT,
  int_AttendantID INT,
  int_PaymentTypeID INT,
  int_CardTypeID INT,
  nv_CardNumber VARCHAR(50),
  nv_ReceiptNumber VARCHAR(100),
  nv_ChequeNumber VARCHAR(50),
  nv_PayeeName VARCHAR(100),
  nv_AuthCode VARCHAR(50),
  nv_TRef VARCHAR(50),
  nv_Source VARCHAR(50),
  int_SuspenseID BIGINT,
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0,
  dt_PaymentDate DATETIME,
  bit_Undone TINYINT NOT NULL DEFAULT 0,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

-- Money received that belongs to no ticket or permit yet; mon_Allocated is what has been moved onto them.
CREATE TABLE tbl_SuspenseAccount (
  int_SuspenseID BIGINT AUTO_INCREMENT PRIMARY KEY,
  int_OrganisationID INT,
  int_EventID BIGINT,
  int_AttendantID INT,
  dt_DateOfPayment DATETIME,
  mon_Amount DECIMAL(19,4) NOT NULL DEFAULT 0,
  mon_Allocated DECIMAL(19,4) NOT NULL DEFAULT 0,
  int_PaymentTypeID INT,
  nv_ReceiptNumber VARCHAR(100), nv_Reg VARCHAR(20), nv_PCNNumber VARCHAR(50), nv_ChequeNo VARCHAR(50),
  nv_CardNumber VARCHAR(50), nv_CardholderName VARCHAR(100), nv_ContactName VARCHAR(100), nv_PhoneNumber VARCHAR(50),
  nv_AuthCode VARCHAR(50), nv_TRef VARCHAR(50), nv_Status VARCHAR(50), int_SourceTypeID INT,
  bit_Removed TINYINT NOT NULL DEFAULT 0
);

-- Receipt documents attached to a ticket's or permit's payment.
CREATE TABLE tbl_PaymentReceipt (
  int_ReceiptID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_EventID BIGINT,
  int_AttendantID INT,
  bin_Attachment LONGBLOB,
  nv_OriginalFileName VARCHAR(200),
  mon_PaidAmount DECIMAL(19,4)
);

-- A web/IVR payment quoted by ValidateTicket, settled when the card payment release arrives (nv_AuthCode).
CREATE TABLE tbl_PaymentRelease (
  int_ReleaseID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_TicketNumber VARCHAR(50) NOT NULL,
  mon_QuotedAmount DECIMAL(19,4),
  dt_QuotedDate DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  nv_AuthCode VARCHAR(50)
);

INSERT INTO tbl_PaymentType (int_PaymentTypeID, nv_PaymentType, bit_None) VALUES
  (1, 'Cash', 0), (2, 'Card', 0), (3, 'Cheque', 0), (4, 'Postal order', 0), (5, 'Card (authorised)', 0), (6, 'Voucher', 0),
  (99, 'None', 1);
INSERT INTO tbl_CardType (int_CardTypeID, nv_CardType, nv_Symbol) VALUES
  (1, 'Visa', 'Visa'), (2, 'Mastercard', 'Mastercard'), (3, 'American Express', 'AMEX');
INSERT INTO tbl_PaymentProcessor (int_OrganisationID, nv_ProcessorName, nv_PaymentServerUrl, nv_PayUrl, nv_MerchantID,
  nv_AccountLogon, nv_SharedSecret, nv_LocationName, nv_CustomerName, nv_CurrencyCode, nv_normalPassword, nv_rebatePassword) VALUES
  (1, 'Realex', 'http://127.0.0.1:8080/realauth', '', 'testmerchant', 'internet', 'secret', 'Test Council', 'Test Council', 'GBP', 'pw', 'rpw'),
  (1, 'PayServe', 'http://127.0.0.1:8080/PayserveThirdPartyInterface.asmx', '', 'testmerchant', 'torriza', 'secret', 'Test Council', 'Test Council', 'GBP', 'pw', 'rpw'),
  (1, 'Realex-HPP', 'http://127.0.0.1:8080/hpp', 'http://127.0.0.1:8080/hpp/pay', 'hppmerchant', 'internet', 'hppsecret', 'Test Council', 'Test Council', 'GBP', 'pw', 'rpw');

-- Stages of the payment tests: a ticket issued (600) may be paid (601) and closed (602, finish); a permit (610) may be
-- paid (611) and closed (612, finish).
INSERT INTO tbl_Stage (int_StageID, nv_StageName, nv_ObjectType, bit_FinishState) VALUES
  (600, 'PCN issued', 'Ticket', 0), (601, 'PCN paid', 'Ticket', 0), (602, 'PCN closed', 'Ticket', 1),
  (610, 'Permit issued', 'Permit', 0), (611, 'Permit paid', 'Permit', 0), (612, 'Permit closed', 'Permit', 1);
INSERT INTO tbl_NextStage (int_StageID, int_NextStageID) VALUES (600, 601), (601, 602), (610, 611), (611, 612);

DELIMITER //

-- Adds p_Delta to the balance of a ticket or permit.
CREATE PROCEDURE pay_ChangeBalance(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_Delta DECIMAL(19,4))
BEGIN
  IF p_ObjectType = 'Ticket' THEN
    UPDATE tbl_Ticket SET mon_Balance = mon_Balance + COALESCE(p_Delta, 0) WHERE int_TicketID = p_ObjectID;
  ELSE
    UPDATE tbl_Permit SET mon_Balance = mon_Balance + COALESCE(p_Delta, 0) WHERE int_PermitID = p_ObjectID;
  END IF;
END //

-- Moves a ticket or permit to p_NextStageID (when it is another stage) after checking it is allowed (100).
CREATE PROCEDURE pay_Move(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_StageID INT, p_NextStageID INT)
BEGIN
  IF p_NextStageID IS NOT NULL AND p_NextStageID <> 0 AND p_NextStageID <> p_StageID THEN
    CALL core_CheckNextStage(p_StageID, p_NextStageID);
    IF p_ObjectType = 'Ticket' THEN
      UPDATE tbl_Ticket SET int_PreviousStageID = int_StageID, int_StageID = p_NextStageID WHERE int_TicketID = p_ObjectID;
    ELSE
      UPDATE tbl_Permit SET int_PreviousStageID = int_StageID, int_StageID = p_NextStageID WHERE int_PermitID = p_ObjectID;
    END IF;
  END IF;
END //

-- Records a payment (a negative amount for a refund or reversal) and takes it off the object's balance.
CREATE PROCEDURE pay_RecordPayment(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_EventID BIGINT, p_AttendantID INT,
  p_PaymentTypeID INT, p_CardTypeID INT, p_CardNumber VARCHAR(50), p_ReceiptNumber VARCHAR(100), p_ChequeNumber VARCHAR(50),
  p_PayeeName VARCHAR(100), p_AuthCode VARCHAR(50), p_TRef VARCHAR(50), p_Source VARCHAR(50), p_SuspenseID BIGINT,
  p_Amount DECIMAL(19,4), p_PaymentDate DATETIME, OUT p_PaymentID BIGINT)
BEGIN
  INSERT INTO tbl_Payment (nv_ObjectType, int_ObjectID, int_EventID, int_AttendantID, int_PaymentTypeID, int_CardTypeID,
    nv_CardNumber, nv_ReceiptNumber, nv_ChequeNumber, nv_PayeeName, nv_AuthCode, nv_TRef, nv_Source, int_SuspenseID,
    mon_Amount, dt_PaymentDate)
  VALUES (p_ObjectType, p_ObjectID, p_EventID, p_AttendantID, p_PaymentTypeID, NULLIF(p_CardTypeID, 0),
    IF(p_CardNumber IS NULL, NULL, RIGHT(p_CardNumber, 4)), p_ReceiptNumber, p_ChequeNumber, p_PayeeName, p_AuthCode, p_TRef,
    p_Source, p_SuspenseID, COALESCE(p_Amount, 0), COALESCE(p_PaymentDate, NOW()));
  SET p_PaymentID = LAST_INSERT_ID();
  CALL pay_ChangeBalance(p_ObjectType, p_ObjectID, -COALESCE(p_Amount, 0));
END //

-- Marks a payment of the object undone and puts its amount back on the balance; 001 when there is no such payment
-- left to undo.
CREATE PROCEDURE pay_UndoPayment(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_PaymentID BIGINT)
BEGIN
  DECLARE v_Amount DECIMAL(19,4);
  SELECT mon_Amount INTO v_Amount FROM tbl_Payment
  WHERE int_PaymentID = p_PaymentID AND nv_ObjectType = p_ObjectType AND int_ObjectID = p_ObjectID AND bit_Undone = 0;
  IF v_Amount IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  UPDATE tbl_Payment SET bit_Undone = 1 WHERE int_PaymentID = p_PaymentID;
  CALL pay_ChangeBalance(p_ObjectType, p_ObjectID, v_Amount);
END //

-- Moves p_Amount of a suspense-account payment onto a ticket or permit as a payment; 001 when the suspense payment
-- is removed, unknown or has not that much left.
CREATE PROCEDURE pay_FromSuspense(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_SuspenseID BIGINT, p_Amount DECIMAL(19,4),
  p_EventID BIGINT, p_AttendantID INT)
BEGIN
  DECLARE v_Left DECIMAL(19,4);
  DECLARE v_PaymentID BIGINT;
  DECLARE v_Type INT;
  SELECT mon_Amount - mon_Allocated, int_PaymentTypeID INTO v_Left, v_Type FROM tbl_SuspenseAccount
  WHERE int_SuspenseID = p_SuspenseID AND bit_Removed = 0;
  IF v_Left IS NULL OR COALESCE(p_Amount, 0) <= 0 OR p_Amount > v_Left THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  UPDATE tbl_SuspenseAccount SET mon_Allocated = mon_Allocated + p_Amount WHERE int_SuspenseID = p_SuspenseID;
  CALL pay_RecordPayment(p_ObjectType, p_ObjectID, p_EventID, p_AttendantID, v_Type, NULL, NULL, NULL, NULL, NULL, NULL, NULL,
    'Suspense', p_SuspenseID, p_Amount, NOW(), v_PaymentID);
END //

-- Payment and card types, a ticket's payments and a card type's symbol, by operation.
CREATE PROCEDURE GTKT_SP_Payment(p_nv_Operation VARCHAR(50), p_int_TicketID BIGINT, p_int_PermitID BIGINT,
  p_int_OrganizationID BIGINT, p_int_CardTypeID INT)
BEGIN
  CASE p_nv_Operation
    WHEN 'fillPaymentGridByTicketID' THEN
      SELECT p.int_PaymentID, p.dt_PaymentDate, p.mon_Amount, t.nv_PaymentType, p.nv_ReceiptNumber, p.nv_AuthCode, p.nv_Source, p.bit_Undone
      FROM tbl_Payment p LEFT JOIN tbl_PaymentType t ON t.int_PaymentTypeID = p.int_PaymentTypeID
      WHERE p.nv_ObjectType = 'Ticket' AND p.int_ObjectID = p_int_TicketID ORDER BY p.int_PaymentID;
    WHEN 'getCartTypeSymbolByID' THEN
      SELECT nv_Symbol FROM tbl_CardType WHERE int_CardTypeID = p_int_CardTypeID;
    ELSE
      IF p_nv_Operation LIKE 'getCardTypes%' THEN
        SELECT int_CardTypeID, nv_CardType, nv_Symbol FROM tbl_CardType ORDER BY int_CardTypeID;
      ELSE
        SELECT int_PaymentTypeID, nv_PaymentType FROM tbl_PaymentType
        WHERE NOT (bit_None = 1 AND p_nv_Operation LIKE '%NoNone') ORDER BY int_PaymentTypeID;
      END IF;
  END CASE;
END //

-- The card-gateway settings of processor p_nvProcessorName for the organisation of the ticket (source type 0) or
-- permit (source type 1) p_intObjectID, or of p_intOrganisationID.
CREATE PROCEDURE GTKT_SP_PaymentThirdPartyInterfaceDetails(p_nv_Operation VARCHAR(50), p_intObjectID BIGINT,
  p_intOrganisationID INT, p_nvProcessorName VARCHAR(50), p_intSourceType INT)
BEGIN
  DECLARE v_Org INT DEFAULT NULLIF(p_intOrganisationID, 0);
  IF v_Org IS NULL AND p_intSourceType = 1 THEN
    SELECT int_OrganisationID INTO v_Org FROM tbl_Permit WHERE int_PermitID = p_intObjectID;
  ELSEIF v_Org IS NULL THEN
    SELECT int_OrganisationID INTO v_Org FROM tbl_Ticket WHERE int_TicketID = p_intObjectID;
  END IF;
  SELECT int_ProcessorID, nv_PaymentServerUrl, nv_PayUrl, nv_MerchantID, nv_AccountLogon, nv_SharedSecret, nv_LocationName,
    nv_CustomerName, nv_CurrencyCode, int_VerificationTimeout, int_SmallestUnit, nv_normalPassword, nv_rebatePassword
  FROM tbl_PaymentProcessor WHERE nv_ProcessorName = p_nvProcessorName AND int_OrganisationID = v_Org;
END //

DELIMITER ;
