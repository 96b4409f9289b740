-- Payments, charges, refunds and the suspense account: payment and card types, the card-gateway settings,
-- the payments of tickets and permits (counter, card, kiosk/ADP, web), the suspense account, receipts and the
-- web payment releases; and the procedures of the payment jobs.
USE torriza_council;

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
  nv_normalPassword VARCHAR(100), nv_rebatePassword VARCHAR(100), nv_refundPassword VARCHAR(100)
);

-- Payments (and refunds/reversals as negative amounts) of tickets; nv_Source says where one came from. Permits' payments
-- are in tbl_PermitPayment (db/70_permits.sql), which the procedures here use for permits. The two take their ids from
-- one sequence, so that the payment feed (GTKT_SP_GetPaymentEvents) reads them in one order.
CREATE SEQUENCE seq_PaymentID;
CREATE TABLE tbl_Payment (
  int_PaymentID BIGINT NOT NULL DEFAULT NEXT VALUE FOR seq_PaymentID PRIMARY KEY,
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
  nv_AccountLogon, nv_SharedSecret, nv_LocationName, nv_CustomerName, nv_CurrencyCode, nv_normalPassword, nv_rebatePassword, nv_refundPassword) VALUES
  (1, 'Realex', 'http://127.0.0.1:8080/realauth', '', 'testmerchant', 'internet', 'secret', 'Test Council', 'Test Council', 'GBP', 'pw', 'rpw', 'fpw'),
  (1, 'PayServe', 'http://127.0.0.1:8080/PayserveThirdPartyInterface.asmx', '', 'testmerchant', 'torriza', 'secret', 'Test Council', 'Test Council', 'GBP', 'pw', 'rpw', 'fpw'),
  (1, 'Realex-HPP', 'http://127.0.0.1:8080/hpp', 'http://127.0.0.1:8080/hpp/pay', 'hppmerchant', 'internet', 'hppsecret', 'Test Council', 'Test Council', 'GBP', 'pw', 'rpw', 'fpw');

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
  IF p_ObjectType = 'Permit' THEN
    INSERT INTO tbl_PermitPayment (nv_ObjectType, int_ObjectID, int_EventID, int_AttendantID, int_PaymentTypeID, int_CardTypeID,
      nv_CardNumber, nv_ChequeNumber, nv_ReceiptNumber, nv_PayeeName, nv_AuthCode, nv_TRef, mon_Amount, dt_PaymentDate)
    VALUES (p_ObjectType, p_ObjectID, p_EventID, p_AttendantID, p_PaymentTypeID, NULLIF(p_CardTypeID, 0),
      IF(p_CardNumber IS NULL, NULL, RIGHT(p_CardNumber, 4)), p_ChequeNumber, p_ReceiptNumber, p_PayeeName, p_AuthCode, p_TRef,
      COALESCE(p_Amount, 0), COALESCE(p_PaymentDate, NOW()));
  ELSE
    INSERT INTO tbl_Payment (nv_ObjectType, int_ObjectID, int_EventID, int_AttendantID, int_PaymentTypeID, int_CardTypeID,
      nv_CardNumber, nv_ReceiptNumber, nv_ChequeNumber, nv_PayeeName, nv_AuthCode, nv_TRef, nv_Source, int_SuspenseID,
      mon_Amount, dt_PaymentDate)
    VALUES (p_ObjectType, p_ObjectID, p_EventID, p_AttendantID, p_PaymentTypeID, NULLIF(p_CardTypeID, 0),
      IF(p_CardNumber IS NULL, NULL, RIGHT(p_CardNumber, 4)), p_ReceiptNumber, p_ChequeNumber, p_PayeeName, p_AuthCode, p_TRef,
      p_Source, p_SuspenseID, COALESCE(p_Amount, 0), COALESCE(p_PaymentDate, NOW()));
  END IF;
  SET p_PaymentID = PREVIOUS VALUE FOR seq_PaymentID;
  CALL pay_ChangeBalance(p_ObjectType, p_ObjectID, -COALESCE(p_Amount, 0));
END //

-- Marks a payment of the object undone and puts its amount back on the balance; 001 when there is no such payment
-- left to undo.
CREATE PROCEDURE pay_UndoPayment(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_PaymentID BIGINT)
BEGIN
  DECLARE v_Amount DECIMAL(19,4);
  IF p_ObjectType = 'Permit' THEN
    SELECT mon_Amount INTO v_Amount FROM tbl_PermitPayment
    WHERE int_PaymentID = p_PaymentID AND nv_ObjectType = p_ObjectType AND int_ObjectID = p_ObjectID AND bit_Undone = 0;
  ELSE
    SELECT mon_Amount INTO v_Amount FROM tbl_Payment
    WHERE int_PaymentID = p_PaymentID AND nv_ObjectType = p_ObjectType AND int_ObjectID = p_ObjectID AND bit_Undone = 0;
  END IF;
  IF v_Amount IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  UPDATE tbl_Payment SET bit_Undone = 1 WHERE int_PaymentID = p_PaymentID AND p_ObjectType <> 'Permit';
  UPDATE tbl_PermitPayment SET bit_Undone = 1 WHERE int_PaymentID = p_PaymentID AND p_ObjectType = 'Permit';
  CALL pay_ChangeBalance(p_ObjectType, p_ObjectID, v_Amount);
END //

-- 001 when the suspense payment is removed, unknown or has not p_Amount left.
CREATE PROCEDURE pay_CheckSuspense(p_SuspenseID BIGINT, p_Amount DECIMAL(19,4))
BEGIN
  DECLARE v_Left DECIMAL(19,4);
  SELECT mon_Amount - mon_Allocated INTO v_Left FROM tbl_SuspenseAccount WHERE int_SuspenseID = p_SuspenseID AND bit_Removed = 0;
  IF v_Left IS NULL OR COALESCE(p_Amount, 0) <= 0 OR p_Amount > v_Left THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
END //

-- Moves p_Amount of a suspense-account payment onto a ticket or permit as a payment (the caller has checked it with
-- pay_CheckSuspense before its first change).
CREATE PROCEDURE pay_FromSuspense(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_SuspenseID BIGINT, p_Amount DECIMAL(19,4),
  p_EventID BIGINT, p_AttendantID INT)
BEGIN
  DECLARE v_PaymentID BIGINT;
  DECLARE v_Type INT;
  SELECT int_PaymentTypeID INTO v_Type FROM tbl_SuspenseAccount WHERE int_SuspenseID = p_SuspenseID;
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
    nv_CustomerName, nv_CurrencyCode, int_VerificationTimeout, int_SmallestUnit, nv_normalPassword, nv_rebatePassword,
    nv_refundPassword
  FROM tbl_PaymentProcessor WHERE nv_ProcessorName = p_nvProcessorName AND int_OrganisationID = v_Org;
END //

DELIMITER ;

DELIMITER //

-- Pays a ticket in two phases. payPCNEventEntry: the ticket must be at p_int_StageID (001) with the balance the caller
-- saw (002), and a next stage must be allowed (100); records the event and returns it (intPaymentEventID,
-- intgRemovalEventID). payPCNPaymentEntry (p_intEventID = that event): records the payment with the gateway's auth
-- code and reference, takes it off the balance, moves the ticket when asked and returns the status text.
CREATE PROCEDURE GTKT_SP_PayPCN(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_ntxt_EventNotes TEXT, p_int_StageID INT, p_int_PaymentTypeID INT, p_nv_CardNumber VARCHAR(20), p_nv_CardExpiryMonth VARCHAR(2),
  p_nv_CardExpiryYear VARCHAR(4), p_nv_CardPin VARCHAR(10), p_nv_CardSecurityNumber VARCHAR(10), p_int_CardTypeID INT,
  p_nv_ReceiptNumber VARCHAR(20), p_nv_ChequeNumber VARCHAR(20), p_mon_PaymentTotal DECIMAL(19,4), p_nv_ContactName VARCHAR(70),
  p_nv_PayeeName VARCHAR(70), p_nv_PayeeAddress VARCHAR(120), p_nv_VoucherSerialNo VARCHAR(50), p_nv_VoucherPinNo VARCHAR(20),
  p_bit_SMSforDriver TINYINT, p_nv_SMSNumber VARCHAR(50), p_mon_BalanceOutstanding DECIMAL(19,4),
  p_mon_PaymentTotal_Display VARCHAR(20), p_mon_AmountOwed_Display VARCHAR(20), p_mon_AmountPaidToDate_Display VARCHAR(20),
  p_nv_CardExpiryMonth_Display VARCHAR(20), p_nv_Operation VARCHAR(100), p_intEventID BIGINT, p_nv_AuthCode VARCHAR(50),
  p_nv_TRef VARCHAR(50), p_intgRemovalEventID INT, p_intEventTypeID INT, p_intEventDescID INT, p_nvStatus VARCHAR(20),
  p_nvDesc VARCHAR(1000), p_bitPayment TINYINT, p_intNextStage INT, p_bitSaveStage TINYINT, p_intOperationID INT,
  p_nvSPOperationID VARCHAR(100), p_nvLocaleId VARCHAR(10), p_dtPaymentDate DATETIME)
BEGIN
  DECLARE v_Next INT DEFAULT IF(p_bitSaveStage = 1 AND p_intNextStage > 0, p_intNextStage, p_int_StageID);
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  IF p_nv_Operation = 'payPCNEventEntry' THEN
    CALL core_CheckStage('Ticket', p_int_TicketID, p_int_StageID);
    IF p_mon_BalanceOutstanding IS NOT NULL
       AND (SELECT mon_Balance FROM tbl_Ticket WHERE int_TicketID = p_int_TicketID) <> p_mon_BalanceOutstanding THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
    END IF;
    IF v_Next <> p_int_StageID THEN
      CALL core_CheckNextStage(p_int_StageID, v_Next);
    END IF;
    CALL core_RecordEvent('Ticket', p_int_TicketID, p_int_AttendantID, p_dt_EventDateTime, p_int_StageID, v_Next, NULL,
      p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, p_intOperationID, p_ntxt_EventNotes, v_EventID);
    SELECT v_EventID AS intPaymentEventID, 0 AS intgRemovalEventID;
  ELSE
    IF NOT EXISTS (SELECT 1 FROM tbl_Event WHERE int_EventID = p_intEventID AND nv_ObjectType = 'Ticket'
                   AND int_ObjectID = p_int_TicketID AND bit_Success = 0) THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
    END IF;
    CALL core_CheckStage('Ticket', p_int_TicketID, p_int_StageID);
    CALL pay_RecordPayment('Ticket', p_int_TicketID, p_intEventID, p_int_AttendantID, p_int_PaymentTypeID, p_int_CardTypeID,
      p_nv_CardNumber, p_nv_ReceiptNumber, p_nv_ChequeNumber, p_nv_PayeeName, p_nv_AuthCode, p_nv_TRef, 'Counter', NULL,
      p_mon_PaymentTotal, COALESCE(p_dtPaymentDate, p_dt_EventDateTime), v_PaymentID);
    CALL pay_Move('Ticket', p_int_TicketID, p_int_StageID, v_Next);
    UPDATE tbl_Event SET bit_Success = 1 WHERE int_EventID = p_intEventID;
    UPDATE tbl_PaymentRelease SET nv_AuthCode = p_nv_AuthCode
    WHERE p_nv_AuthCode IS NOT NULL AND nv_AuthCode IS NULL
      AND nv_TicketNumber = (SELECT nv_PCNNumber FROM tbl_Ticket WHERE int_TicketID = p_int_TicketID);
    SELECT 'PCN payment recorded successfully';
  END IF;
END //

-- Reverses a payment of p_mon_PaymentTotal on a ticket: 001 when the ticket is not at p_int_StageID or is at a finish
-- stage, 002 when its balance is not the one the caller saw.
CREATE PROCEDURE GTKT_SP_UnPayPCN(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_ntxt_EventNotes TEXT, p_int_StageID INT, p_mon_PaymentTotal DECIMAL(19,4), p_mon_BalanceOutstanding DECIMAL(19,4),
  p_mon_PaymentTotal_Display VARCHAR(50), p_int_ReasonID INT, p_mon_AmountOwed_Display VARCHAR(20),
  p_mon_AmountPaidToDate_Display VARCHAR(20), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  CALL core_CheckStage('Ticket', p_int_TicketID, p_int_StageID);
  IF EXISTS (SELECT 1 FROM tbl_Stage WHERE int_StageID = p_int_StageID AND bit_FinishState = 1) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  IF (SELECT mon_Balance FROM tbl_Ticket WHERE int_TicketID = p_int_TicketID) <> p_mon_BalanceOutstanding THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
  END IF;
  CALL core_RecordEvent('Ticket', p_int_TicketID, p_int_AttendantID, p_dt_EventDateTime, p_int_StageID, p_int_StageID,
    p_int_ReasonID, 'UnPay', 'Payment reversed', NULL, NULL, NULL, p_ntxt_EventNotes, v_EventID);
  CALL pay_RecordPayment('Ticket', p_int_TicketID, v_EventID, p_int_AttendantID, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL,
    'UnPay', NULL, -p_mon_PaymentTotal, p_dt_EventDateTime, v_PaymentID);
  SELECT 'PCN payment reversed successfully';
END //

-- Adds p_monAdjustAmount and p_monAdditionalAmount to a ticket's balance: 001 when the ticket is not at p_intStageID,
-- 100 when the next stage it is to be moved to is not allowed. Returns the status text as a one-row table.
CREATE PROCEDURE GTKT_SP_AdjustBalance(p_intTicketID BIGINT, p_intAttendantID INT, p_dtEventDateTime DATETIME,
  p_intStageID INT, p_monAdjustAmount DECIMAL(19,4), p_monAdditionalAmount DECIMAL(19,4), p_monBalanceOutstanding DECIMAL(19,4),
  p_monTotalPaidToDate DECIMAL(19,4), p_strNotes TEXT, p_intReasonID INT, p_nvStatus VARCHAR(20), p_nvDesc VARCHAR(1000),
  p_intEventDescID INT, p_intEventTypeID INT, p_nvAdditionalEvent VARCHAR(10), p_intNextStageID INT, p_intSaveStageID TINYINT,
  p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_Action('Ticket', p_intTicketID, p_intStageID, IF(p_intSaveStageID = 1, p_intNextStageID, NULL), p_intAttendantID,
    p_dtEventDateTime, p_strNotes, p_intReasonID, p_nvStatus, p_nvDesc, p_intEventTypeID, p_intEventDescID, NULL, v_EventID);
  CALL pay_ChangeBalance('Ticket', p_intTicketID, COALESCE(p_monAdjustAmount, 0) + COALESCE(p_monAdditionalAmount, 0));
  SELECT 'Balance adjusted successfully' AS nvStatus;
END //

-- Sets a fixed adjusted charge (the new balance) on a ticket or permit; 001 when it is not at p_intStageID.
CREATE PROCEDURE pay_FixAdjustCharge(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_AttendantID INT, p_EventDateTime DATETIME,
  p_StageID INT, p_NewBalance DECIMAL(19,4), p_EventDescID INT, p_EventTypeID INT, p_Status VARCHAR(100), p_AdjustPercent DOUBLE)
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_Old DECIMAL(19,4);
  CALL core_Action(p_ObjectType, p_ObjectID, p_StageID, NULL, p_AttendantID, p_EventDateTime,
    CONCAT('Charge adjusted by ', COALESCE(p_AdjustPercent, 0), '% to ', COALESCE(p_NewBalance, 0)), NULL, p_Status,
    'Fixed adjusted charge', p_EventTypeID, p_EventDescID, NULL, v_EventID);
  IF p_ObjectType = 'Ticket' THEN
    SELECT mon_Balance INTO v_Old FROM tbl_Ticket WHERE int_TicketID = p_ObjectID;
  ELSE
    SELECT mon_Balance INTO v_Old FROM tbl_Permit WHERE int_PermitID = p_ObjectID;
  END IF;
  CALL pay_ChangeBalance(p_ObjectType, p_ObjectID, COALESCE(p_NewBalance, 0) - v_Old);
END //

CREATE PROCEDURE GTKT_SP_AddFixAdjustChargeTicket(p_intTicketID BIGINT, p_intAttendantID INT, p_dtEventDateTime DATETIME,
  p_intStageID INT, p_monNewBalance DECIMAL(19,4), p_intEventDescID INT, p_intEventTypeID INT, p_nvStatus VARCHAR(100),
  p_floatAdjustPercent DOUBLE, p_nvLocaleId VARCHAR(10))
BEGIN
  CALL pay_FixAdjustCharge('Ticket', p_intTicketID, p_intAttendantID, p_dtEventDateTime, p_intStageID, p_monNewBalance,
    p_intEventDescID, p_intEventTypeID, p_nvStatus, p_floatAdjustPercent);
  SELECT 'Fixed adjusted charge added successfully';
END //

CREATE PROCEDURE GTKT_SP_AddFixAdjustChargePermit(p_intPermitID BIGINT, p_intAttendantID INT, p_dtEventDateTime DATETIME,
  p_intStageID INT, p_monNewBalance DECIMAL(19,4), p_intEventDescID INT, p_intEventTypeID INT, p_nvStatus VARCHAR(100),
  p_floatAdjustPercent DOUBLE, p_nvLocaleId VARCHAR(10))
BEGIN
  CALL pay_FixAdjustCharge('Permit', p_intPermitID, p_intAttendantID, p_dtEventDateTime, p_intStageID, p_monNewBalance,
    p_intEventDescID, p_intEventTypeID, p_nvStatus, p_floatAdjustPercent);
  SELECT 'Fixed adjusted charge added successfully';
END //

-- Money into the suspense account in two phases: paymentToSuspenseEventEntry records the event and returns its id;
-- paymentToSuspensePaymentEntry (p_intEventID = that event) records the payment and returns "<suspenseID>~<message>".
CREATE PROCEDURE GTKT_SP_AddPaymentToSuspenseAc(p_intAttendantID INT, p_intOrganisationID INT, p_dtDateOfPayment DATETIME,
  p_monPaymentAmount DECIMAL(19,4), p_intPaymentTypeID INT, p_nvReceiptNumber VARCHAR(100), p_strNotes TEXT,
  p_dtEventDateTime DATETIME, p_intStageId INT, p_strReg VARCHAR(20), p_strPCNNumber VARCHAR(20), p_nv_ChequeNo VARCHAR(50),
  p_nv_CardNumber VARCHAR(50), p_nv_CardholderName VARCHAR(50), p_nv_CardExpiryMonth VARCHAR(20), p_nv_CardExpiryYear VARCHAR(20),
  p_nv_CardholderAddress VARCHAR(100), p_nv_PhoneNumber VARCHAR(50), p_nv_ContactName VARCHAR(50), p_nv_VoucherNumber VARCHAR(50),
  p_nv_VoucherPin VARCHAR(50), p_nv_Operation VARCHAR(100), p_intEventID BIGINT, p_nv_AuthCode VARCHAR(50), p_nv_TRef VARCHAR(50),
  p_nv_CardSecurityNumber VARCHAR(50), p_nv_Status VARCHAR(50), p_int_SourceTypeID INT, p_nvLocaleId VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  IF p_nv_Operation = 'paymentToSuspenseEventEntry' THEN
    CALL core_RecordEvent('Suspense', 0, p_intAttendantID, p_dtEventDateTime, NULL, NULL, NULL, p_nv_Status,
      'Payment to suspense account', NULL, NULL, NULL, p_strNotes, v_EventID);
    SELECT v_EventID;
  ELSE
    INSERT INTO tbl_SuspenseAccount (int_OrganisationID, int_EventID, int_AttendantID, dt_DateOfPayment, mon_Amount,
      int_PaymentTypeID, nv_ReceiptNumber, nv_Reg, nv_PCNNumber, nv_ChequeNo, nv_CardNumber, nv_CardholderName, nv_ContactName,
      nv_PhoneNumber, nv_AuthCode, nv_TRef, nv_Status, int_SourceTypeID)
    VALUES (p_intOrganisationID, p_intEventID, p_intAttendantID, COALESCE(p_dtDateOfPayment, NOW()), COALESCE(p_monPaymentAmount, 0),
      p_intPaymentTypeID, p_nvReceiptNumber, p_strReg, p_strPCNNumber, p_nv_ChequeNo,
      IF(p_nv_CardNumber IS NULL, NULL, RIGHT(p_nv_CardNumber, 4)), p_nv_CardholderName, p_nv_ContactName, p_nv_PhoneNumber,
      p_nv_AuthCode, p_nv_TRef, p_nv_Status, p_int_SourceTypeID);
    SET v_EventID = LAST_INSERT_ID();
    UPDATE tbl_Event SET int_ObjectID = v_EventID, bit_Success = 1 WHERE int_EventID = p_intEventID AND nv_ObjectType = 'Suspense';
    SELECT CONCAT(v_EventID, '~', 'Payment added to the suspense account successfully');
  END IF;
END //

-- Removes a payment from the suspense account; 001 when it is unknown, removed already or partly moved onto a ticket
-- or permit.
CREATE PROCEDURE GTKT_SP_RemoveSuspenseAcPayment(p_intSuspenseId BIGINT, p_intAttendantID INT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  IF NOT EXISTS (SELECT 1 FROM tbl_SuspenseAccount WHERE int_SuspenseID = p_intSuspenseId AND bit_Removed = 0 AND mon_Allocated = 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  UPDATE tbl_SuspenseAccount SET bit_Removed = 1 WHERE int_SuspenseID = p_intSuspenseId;
  CALL core_RecordEvent('Suspense', p_intSuspenseId, p_intAttendantID, NOW(), NULL, NULL, NULL, 'Removed',
    'Payment removed from the suspense account', NULL, NULL, NULL, NULL, v_EventID);
  SELECT 'Payment removed from the suspense account successfully';
END //

-- Moves p_mon_AmountEntered of suspense payment p_intSuspenseID onto a ticket (optionally assigning it): 001 when the
-- ticket is not at p_intStageID or the suspense payment cannot give that amount.
CREATE PROCEDURE GTKT_SP_SuspendedPayment(p_intAttendantID INT, p_intTicketID BIGINT, p_intUserAssignedTo INT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_strNotes TEXT, p_intReasonID INT, p_intSuspenseID BIGINT, p_mon_AmountOwed_Display VARCHAR(20),
  p_mon_AmountPaidToDate_Display VARCHAR(20), p_mon_AmountEntered DECIMAL(19,4), p_nvLocaleId VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_CheckStage('Ticket', p_intTicketID, p_intStageID);
  CALL pay_CheckSuspense(p_intSuspenseID, p_mon_AmountEntered);
  CALL core_Action('Ticket', p_intTicketID, p_intStageID, NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID,
    'Suspended payment', 'Suspended payment associated', NULL, NULL, NULL, v_EventID);
  CALL pay_FromSuspense('Ticket', p_intTicketID, p_intSuspenseID, p_mon_AmountEntered, v_EventID, p_intAttendantID);
  IF p_intUserAssignedTo IS NOT NULL THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_intUserAssignedTo WHERE int_TicketID = p_intTicketID;
  END IF;
  SELECT 'Suspended payment associated successfully';
END //

-- The same for a permit, which may also move to p_intNextStage (100 when not allowed).
CREATE PROCEDURE GTKT_SP_AssociateSuspendedPaymentForPermit(p_intAttendantID INT, p_intPermitID BIGINT, p_intUserAssignedTo INT,
  p_intStageID INT, p_strNotes TEXT, p_intReasonID INT, p_intSuspenseID BIGINT, p_mon_AmountEntered DECIMAL(19,4),
  p_pstrStatus VARCHAR(200), p_pstrDescCol VARCHAR(1000), p_pintEventDescID INT, p_pintEventTypeID INT, p_pintSecondEventDescID INT,
  p_intSourceType INT, p_intOperationID INT, p_intNextStage INT, p_isSaveStage TINYINT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_CheckStage('Permit', p_intPermitID, p_intStageID);
  CALL pay_CheckSuspense(p_intSuspenseID, p_mon_AmountEntered);
  CALL core_Action('Permit', p_intPermitID, p_intStageID, IF(p_isSaveStage = 1, p_intNextStage, NULL), p_intAttendantID, NOW(),
    p_strNotes, p_intReasonID, p_pstrStatus, p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  CALL pay_FromSuspense('Permit', p_intPermitID, p_intSuspenseID, p_mon_AmountEntered, v_EventID, p_intAttendantID);
  SELECT 'Suspended payment associated successfully';
END //

-- Refunds p_monAmount of a ticket's payments, to the payer or into the suspense account: 001 when the ticket is not at
-- p_intStageID, 110 when a refund to the suspense account is not positive or more than has been paid.
CREATE PROCEDURE GTKT_SP_RefundPayment(p_intObjectId BIGINT, p_intAttendantID INT, p_strNotes TEXT, p_intStageID INT,
  p_dtEventDateTime DATETIME, p_intReasonID INT, p_monAmount DECIMAL(19,4), p_boolIsRefundToSuspense TINYINT,
  p_nv_PaymentReference VARCHAR(100), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  DECLARE v_SuspenseID BIGINT;
  CALL core_CheckStage('Ticket', p_intObjectId, p_intStageID);
  IF p_boolIsRefundToSuspense = 1 AND (COALESCE(p_monAmount, 0) <= 0 OR p_monAmount > (SELECT COALESCE(SUM(mon_Amount), 0)
      FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = p_intObjectId AND bit_Undone = 0)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '110';
  END IF;
  CALL core_Action('Ticket', p_intObjectId, p_intStageID, NULL, p_intAttendantID, p_dtEventDateTime, p_strNotes, p_intReasonID,
    'Refund', IF(p_boolIsRefundToSuspense = 1, 'Refund to the suspense account', 'Refund'), NULL, NULL, NULL, v_EventID);
  IF p_boolIsRefundToSuspense = 1 THEN
    INSERT INTO tbl_SuspenseAccount (int_OrganisationID, int_EventID, int_AttendantID, dt_DateOfPayment, mon_Amount, nv_ReceiptNumber,
      nv_Reg, nv_PCNNumber, nv_Status)
    SELECT int_OrganisationID, v_EventID, p_intAttendantID, NOW(), p_monAmount, p_nv_PaymentReference, nv_VRM, nv_PCNNumber, 'Refund'
    FROM tbl_Ticket WHERE int_TicketID = p_intObjectId;
    SET v_SuspenseID = LAST_INSERT_ID();
  END IF;
  CALL pay_RecordPayment('Ticket', p_intObjectId, v_EventID, p_intAttendantID, NULL, NULL, NULL, p_nv_PaymentReference, NULL, NULL,
    NULL, NULL, 'Refund', v_SuspenseID, -p_monAmount, p_dtEventDateTime, v_PaymentID);
  SELECT 'Refund recorded successfully';
END //

-- RefundPermit refunds p_RefundAmount of a permit's payments; ClosePermit ends it now. 001 when the permit is cancelled,
-- 100 when the stage it is to be moved to (p_intNewStageID, with p_boolIsSaveStage) is not allowed.
CREATE PROCEDURE GTKT_SP_RefundPermit(p_nvOperation VARCHAR(100), p_intAttendantID INT, p_intPermitID BIGINT,
  p_RefundAmount DECIMAL(19,4), p_strNotes TEXT, p_intNewStageID INT, p_intReasonID INT, p_boolIsSaveStage TINYINT,
  p_pstrStatus VARCHAR(200), p_pstrDescCol VARCHAR(1000), p_pintEventDescID INT, p_pintEventTypeID INT, p_IsBitPayment TINYINT,
  p_boolIsgPayment TINYINT, p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_Stage INT;
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  SELECT int_StageID INTO v_Stage FROM tbl_Permit WHERE int_PermitID = p_intPermitID;
  CALL core_Action('Permit', p_intPermitID, v_Stage, IF(p_boolIsSaveStage = 1, p_intNewStageID, NULL), p_intAttendantID, NOW(),
    p_strNotes, p_intReasonID, p_pstrStatus, p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, NULL, v_EventID);
  IF p_nvOperation = 'RefundPermit' THEN
    CALL pay_RecordPayment('Permit', p_intPermitID, v_EventID, p_intAttendantID, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL,
      'Refund', NULL, -p_RefundAmount, NOW(), v_PaymentID);
    SELECT 'Permit payment refunded successfully';
  ELSE
    UPDATE tbl_Permit SET dt_End = LEAST(COALESCE(dt_End, NOW()), NOW()) WHERE int_PermitID = p_intPermitID;
    SELECT 'Permit closed successfully';
  END IF;
END //

-- Undoes a payment of a ticket; 001 when the ticket is not at p_intStageId or the payment is not one of its payments
-- still in force.
CREATE PROCEDURE GTKT_SP_UndoPayment(p_intTicketId BIGINT, p_intPaymentID BIGINT, p_intAttendantID INT, p_strNotes TEXT,
  p_intStageId INT, p_intReasonId INT, p_pstrStatus VARCHAR(50), p_pstrDescCol VARCHAR(200), p_pintEventDescID INT,
  p_pintEventTypeID INT, p_intOperationID INT, p_nvLocaleID VARCHAR(10), p_balanceOutstanding VARCHAR(20),
  p_PaymentBalance VARCHAR(20), p_intExitFromReapp INT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_CheckStage('Ticket', p_intTicketId, p_intStageId);
  CALL pay_UndoPayment('Ticket', p_intTicketId, p_intPaymentID);
  CALL core_Action('Ticket', p_intTicketId, p_intStageId, NULL, p_intAttendantID, NOW(), p_strNotes, p_intReasonId, p_pstrStatus,
    p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  SELECT 'Payment undone successfully';
END //

-- The same for a permit.
CREATE PROCEDURE GTKT_SP_UndoPaymentForPermit(p_intPermitId BIGINT, p_intPaymentID BIGINT, p_intAttendantID INT, p_strNotes TEXT,
  p_intStageId INT, p_intReasonId INT, p_pstrStatus VARCHAR(50), p_pstrDescCol VARCHAR(200), p_pintEventDescID INT,
  p_pintEventTypeID INT, p_intOperationID INT, p_nvLocaleID VARCHAR(10), p_balanceOutstanding VARCHAR(20),
  p_PaymentBalance VARCHAR(20), p_intExitFromReapp INT, p_bitSaveStage TINYINT)
BEGIN
  DECLARE v_EventID BIGINT;
  CALL core_CheckStage('Permit', p_intPermitId, p_intStageId);
  CALL pay_UndoPayment('Permit', p_intPermitId, p_intPaymentID);
  CALL core_Action('Permit', p_intPermitId, p_intStageId, NULL, p_intAttendantID, NOW(), p_strNotes, p_intReasonId, p_pstrStatus,
    p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  SELECT 'Permit payment undone successfully';
END //

-- Changes the dates of payments of a ticket (source type 1: a permit). p_strModifiedDates lists "paymentID~date" pairs
-- separated by "|". 001 when the object is not at p_intStageId, 002 when a payment listed is not one of its payments
-- in force or its date is not a date.
CREATE PROCEDURE GTKT_SP_ModifyPaymentDateGeneric(p_intTicketId BIGINT, p_intAttendantID INT, p_strNotes TEXT,
  p_strModifiedDates VARCHAR(4000), p_intStageId INT, p_intReasonId INT, p_intSourceType INT, p_pstrDescCol VARCHAR(200),
  p_pintEventDescID INT, p_pintEventTypeID INT, p_intOperationID INT, p_pstrStatus VARCHAR(50), p_nvLocaleID VARCHAR(10))
BEGIN
  DECLARE v_Type VARCHAR(50) DEFAULT IF(p_intSourceType = 1, 'Permit', 'Ticket');
  DECLARE v_EventID BIGINT;
  DECLARE v_Rest VARCHAR(4000) DEFAULT COALESCE(p_strModifiedDates, '');
  DECLARE v_Item VARCHAR(200);
  DECLARE v_Count INT DEFAULT 0;
  CALL core_CheckStage(v_Type, p_intTicketId, p_intStageId);
  WHILE v_Rest <> '' DO
    SET v_Item = SUBSTRING_INDEX(v_Rest, '|', 1);
    SET v_Rest = IF(LOCATE('|', v_Rest) > 0, SUBSTRING(v_Rest, LOCATE('|', v_Rest) + 1), '');
    IF NOT EXISTS (SELECT 1 FROM tbl_Payment WHERE v_Type = 'Ticket' AND int_PaymentID = CAST(SUBSTRING_INDEX(v_Item, '~', 1) AS INT)
        AND nv_ObjectType = v_Type AND int_ObjectID = p_intTicketId AND bit_Undone = 0 UNION ALL SELECT 1 FROM tbl_PermitPayment
        WHERE v_Type = 'Permit' AND int_PaymentID = CAST(SUBSTRING_INDEX(v_Item, '~', 1) AS INT) AND nv_ObjectType = v_Type
        AND int_ObjectID = p_intTicketId AND bit_Undone = 0) OR CAST(SUBSTRING_INDEX(v_Item, '~', -1) AS DATETIME) IS NULL THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '002';
    END IF;
  END WHILE;
  SET v_Rest = COALESCE(p_strModifiedDates, '');
  CALL core_Action(v_Type, p_intTicketId, p_intStageId, NULL, p_intAttendantID, NOW(), p_strNotes, p_intReasonId, p_pstrStatus,
    p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  WHILE v_Rest <> '' DO
    SET v_Item = SUBSTRING_INDEX(v_Rest, '|', 1);
    SET v_Rest = IF(LOCATE('|', v_Rest) > 0, SUBSTRING(v_Rest, LOCATE('|', v_Rest) + 1), '');
    IF v_Type = 'Permit' THEN
      UPDATE tbl_PermitPayment SET dt_PaymentDate = CAST(SUBSTRING_INDEX(v_Item, '~', -1) AS DATETIME)
      WHERE int_PaymentID = CAST(SUBSTRING_INDEX(v_Item, '~', 1) AS INT) AND nv_ObjectType = v_Type
        AND int_ObjectID = p_intTicketId AND bit_Undone = 0;
    ELSE
      UPDATE tbl_Payment SET dt_PaymentDate = CAST(SUBSTRING_INDEX(v_Item, '~', -1) AS DATETIME)
      WHERE int_PaymentID = CAST(SUBSTRING_INDEX(v_Item, '~', 1) AS INT) AND nv_ObjectType = v_Type
        AND int_ObjectID = p_intTicketId AND bit_Undone = 0;
    END IF;
    SET v_Count = v_Count + 1;
  END WHILE;
  SELECT CONCAT(v_Count, ' payment date(s) modified successfully');
END //

-- Attaches a payment receipt to a ticket (source type 1: a permit), moving it to p_intNextStageID when p_bIsSaveStage
-- (100 when not allowed); 001 when the object is unknown or cancelled.
CREATE PROCEDURE GTKT_SP_AddReceipt(p_intObjectID BIGINT, p_intAttendantID BIGINT, p_binAttachment LONGBLOB,
  p_nvOriginalFileName VARCHAR(200), p_intSourceType BIGINT, p_monPaidAmount DECIMAL(19,4), p_bIsSaveStage TINYINT,
  p_intOperationID INT, p_pstrDescCol VARCHAR(500), p_pintEventDescID INT, p_pintEventTypeID INT, p_pstrStatus VARCHAR(500),
  p_intNextStageID INT, p_strNotes TEXT, p_nvLocaleID VARCHAR(10), p_intOrganisationId VARCHAR(20), p_intNextClampRemovalStage INT)
BEGIN
  DECLARE v_Type VARCHAR(50) DEFAULT IF(p_intSourceType = 1, 'Permit', 'Ticket');
  DECLARE v_Stage INT;
  DECLARE v_EventID BIGINT;
  IF v_Type = 'Ticket' THEN
    SELECT int_StageID INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_intObjectID;
  ELSE
    SELECT int_StageID INTO v_Stage FROM tbl_Permit WHERE int_PermitID = p_intObjectID;
  END IF;
  CALL core_Action(v_Type, p_intObjectID, v_Stage, IF(p_bIsSaveStage = 1, p_intNextStageID, NULL), p_intAttendantID, NOW(),
    p_strNotes, NULL, LEFT(p_pstrStatus, 200), p_pstrDescCol, p_pintEventTypeID, p_pintEventDescID, p_intOperationID, v_EventID);
  INSERT INTO tbl_PaymentReceipt (nv_ObjectType, int_ObjectID, int_EventID, int_AttendantID, bin_Attachment, nv_OriginalFileName,
    mon_PaidAmount)
  VALUES (v_Type, p_intObjectID, v_EventID, p_intAttendantID, p_binAttachment, p_nvOriginalFileName, p_monPaidAmount);
END //

-- A ticket's id by its number (no row when there is none).
CREATE PROCEDURE GTKT_SP_GetTicketID(p_nv_TicketNumber VARCHAR(50))
BEGIN
  SELECT int_TicketID FROM tbl_Ticket WHERE nv_PCNNumber = p_nv_TicketNumber;
END //

-- What the web and phone payments need of a ticket, by operation: validateTicketDetails(WithPhotos) (number and
-- registration must match, the ticket open; a row for each photo of tbl_ObjectAttachment), getDetailsForPayment (with the latest quote of tbl_PaymentRelease) and
-- checkIfPaymentRecorded (1 when a quote awaits payment and no payment carries p_nvAuthCode yet).
CREATE PROCEDURE GTKT_SP_GetIVRTicketDetails(p_nvOperation VARCHAR(100), p_nvTicketNumber VARCHAR(50), p_nvRegNumber VARCHAR(20),
  p_nvAuthCode VARCHAR(50))
BEGIN
  IF p_nvOperation IN ('validateTicketDetails', 'validateTicketDetailsWithPhotos') THEN
    SELECT t.mon_Balance AS mon_BalanceOutstanding, COALESCE(l.nv_LocationName, '') AS nv_LocationName,
      t.dt_Issued AS dt_DateAndTimeIssued, COALESCE(c.nv_Description, '') AS nv_OffenceDescription, t.nv_VRM AS nv_Reg,
      COALESCE(p.nv_CurrencyCode, 'GBP') AS nv_Currency, o.nv_OrganisationName AS nv_Account,
      COALESCE(l.nv_Latitude, '') AS nv_Latitude, COALESCE(l.nv_Longitude, '') AS nv_Longitude, a.int_AttachmentID AS int_PictureID
    FROM tbl_Ticket t LEFT JOIN tbl_Organisation o ON o.int_OrganisationID = t.int_OrganisationID
      LEFT JOIN tbl_Location l ON l.int_LocationID = t.int_LocationID
      LEFT JOIN tbl_Contravention c ON c.int_ContraventionID = t.int_ContraventionID
      LEFT JOIN tbl_ObjectAttachment a ON a.nv_ObjectType = 'Ticket' AND a.int_ObjectID = t.int_TicketID
        AND a.nv_AttachmentType = 'P' AND a.bit_Removed = 0
      LEFT JOIN tbl_PaymentProcessor p ON p.int_OrganisationID = t.int_OrganisationID AND p.nv_ProcessorName = 'Realex-HPP'
      LEFT JOIN tbl_Stage s ON s.int_StageID = t.int_StageID
    WHERE t.nv_PCNNumber = p_nvTicketNumber AND REPLACE(t.nv_VRM, ' ', '') = REPLACE(p_nvRegNumber, ' ', '')
      AND t.bit_Cancelled = 0 AND COALESCE(s.bit_FinishState, 0) = 0
    ORDER BY a.int_AttachmentID;
  ELSEIF p_nvOperation = 'getDetailsForPayment' THEN
    SELECT t.int_TicketID, t.int_StageID, t.mon_Balance AS mon_BalanceOutstanding, c.int_WebPaymentType AS int_WebCreditCardPaymentType,
      c.int_WebUserID, CAST((SELECT COALESCE(SUM(mon_Amount), 0) FROM tbl_Payment WHERE nv_ObjectType = 'Ticket'
        AND int_ObjectID = t.int_TicketID AND bit_Undone = 0) AS DECIMAL(19,4)) AS mon_TotalPaid,
      COALESCE(r.mon_QuotedAmount, t.mon_Balance) AS mon_QuotedAmount, COALESCE(r.dt_QuotedDate, NOW()) AS dt_QuotedDate,
      COALESCE(p.nv_CurrencyCode, 'GBP') AS nv_Currency
    FROM tbl_Ticket t LEFT JOIN tbl_Configuration c ON c.int_OrganisationID = t.int_OrganisationID
      LEFT JOIN tbl_PaymentProcessor p ON p.int_OrganisationID = t.int_OrganisationID AND p.nv_ProcessorName = 'Realex-HPP'
      LEFT JOIN tbl_PaymentRelease r ON r.int_ReleaseID = (SELECT MAX(int_ReleaseID) FROM tbl_PaymentRelease
        WHERE nv_TicketNumber = t.nv_PCNNumber AND nv_AuthCode IS NULL)
    WHERE t.nv_PCNNumber = p_nvTicketNumber;
  ELSEIF p_nvOperation = 'checkIfPaymentRecorded' THEN
    SELECT EXISTS (SELECT 1 FROM tbl_PaymentRelease WHERE nv_TicketNumber = p_nvTicketNumber AND nv_AuthCode IS NULL)
      AND NOT EXISTS (SELECT 1 FROM tbl_Payment p JOIN tbl_Ticket t ON t.int_TicketID = p.int_ObjectID AND p.nv_ObjectType = 'Ticket'
        WHERE t.nv_PCNNumber = p_nvTicketNumber AND p.nv_AuthCode = p_nvAuthCode);
  END IF;
END //

-- Records the amount quoted to a web or phone payer of a ticket (ValidateTicket), until the payment release settles it.
CREATE PROCEDURE GTKT_SP_SaveReleaseDetails(p_nvTicketNumber VARCHAR(50), p_monAmount DECIMAL(19,4))
BEGIN
  INSERT INTO tbl_PaymentRelease (nv_TicketNumber, mon_QuotedAmount) VALUES (p_nvTicketNumber, p_monAmount);
END //

-- The answer row of the external (CPMS/ADP) payment services: Code, Level, Message and the ticket's issue date.
CREATE PROCEDURE pay_ADPAnswer(p_TicketID BIGINT, p_Code INT, p_Level VARCHAR(20), p_Message VARCHAR(400))
BEGIN
  SELECT p_Code AS Code, p_Level AS Level, p_Message AS Message,
    COALESCE((SELECT dt_Issued FROM tbl_Ticket WHERE int_TicketID = p_TicketID), '1900-01-01') AS IssuedDate;
END //

-- An external payment of a ticket by its number (kiosk payments as the kiosk user and payment type, others as the ADP
-- ones of the organisation's settings). Code 100 INFO: paid; 101 ERROR: no such ticket; 102 ERROR: the ticket is
-- cancelled or at a finish stage.
CREATE PROCEDURE GTKT_SP_ADP_PayPCN(p_nv_TicketNumber VARCHAR(50), p_mon_PaymentTotal DECIMAL(19,4), p_dt_EventDateTime DATETIME,
  p_nv_ReceiptNumber VARCHAR(50), p_nv_paymentIdentifier VARCHAR(50), p_nv_KioskID VARCHAR(50), p_nv_KioskPayDateTime VARCHAR(50))
BEGIN
  DECLARE v_TicketID BIGINT;
  DECLARE v_Stage INT;
  DECLARE v_Closed INT;
  DECLARE v_User INT;
  DECLARE v_Type INT;
  DECLARE v_Kiosk INT DEFAULT LOWER(TRIM(p_nv_paymentIdentifier)) = 'kiosk';
  DECLARE v_EventID BIGINT;
  DECLARE v_PaymentID BIGINT;
  SELECT t.int_TicketID, t.int_StageID, t.bit_Cancelled OR COALESCE(s.bit_FinishState, 0),
    IF(v_Kiosk, c.int_KioskUserID, c.int_ADPUserID), IF(v_Kiosk, c.int_KioskPaymentType, c.int_ADPPaymentType)
    INTO v_TicketID, v_Stage, v_Closed, v_User, v_Type
  FROM tbl_Ticket t LEFT JOIN tbl_Stage s ON s.int_StageID = t.int_StageID
    LEFT JOIN tbl_Configuration c ON c.int_OrganisationID = t.int_OrganisationID
  WHERE t.nv_PCNNumber = p_nv_TicketNumber;
  IF v_TicketID IS NULL THEN
    CALL pay_ADPAnswer(NULL, 101, 'ERROR', 'NOT_FOUND - No PVT with this number');
  ELSEIF v_Closed THEN
    CALL pay_ADPAnswer(v_TicketID, 102, 'ERROR', 'CLOSED - The PVT is cancelled or closed');
  ELSE
    CALL core_RecordEvent('Ticket', v_TicketID, v_User, p_dt_EventDateTime, v_Stage, v_Stage, NULL, 'Paid',
      CONCAT('External payment (', COALESCE(p_nv_paymentIdentifier, ''), ')'), NULL, NULL, NULL,
      IF(v_Kiosk, CONCAT('Kiosk ', COALESCE(p_nv_KioskID, ''), ' at ', COALESCE(p_nv_KioskPayDateTime, '')), NULL), v_EventID);
    CALL pay_RecordPayment('Ticket', v_TicketID, v_EventID, v_User, v_Type, NULL, NULL, p_nv_ReceiptNumber, NULL, NULL, NULL, NULL,
      COALESCE(p_nv_paymentIdentifier, 'ADP'), NULL, p_mon_PaymentTotal, p_dt_EventDateTime, v_PaymentID);
    CALL pay_ADPAnswer(v_TicketID, 100, 'INFO', 'PAID - Payment recorded');
  END IF;
END //

-- Undoes the external payment of a ticket with that receipt number and amount. Code 100 INFO: undone; 101 ERROR: no
-- such ticket; 103 ERROR: no such payment in force.
CREATE PROCEDURE GTKT_SP_ADP_UnPayPCN(p_nv_TicketNumber VARCHAR(50), p_mon_PaymentTotal DECIMAL(19,4), p_dt_EventDateTime DATETIME,
  p_nv_ReceiptNumber VARCHAR(50), p_nv_PaymentIdentifier VARCHAR(50))
BEGIN
  DECLARE v_TicketID BIGINT;
  DECLARE v_PaymentID BIGINT;
  DECLARE v_EventID BIGINT;
  SELECT int_TicketID INTO v_TicketID FROM tbl_Ticket WHERE nv_PCNNumber = p_nv_TicketNumber;
  SELECT MAX(int_PaymentID) INTO v_PaymentID FROM tbl_Payment WHERE nv_ObjectType = 'Ticket' AND int_ObjectID = v_TicketID
    AND nv_ReceiptNumber = p_nv_ReceiptNumber AND mon_Amount = p_mon_PaymentTotal AND bit_Undone = 0;
  IF v_TicketID IS NULL THEN
    CALL pay_ADPAnswer(NULL, 101, 'ERROR', 'NOT_FOUND - No PVT with this number');
  ELSEIF v_PaymentID IS NULL THEN
    CALL pay_ADPAnswer(v_TicketID, 103, 'ERROR', 'NO_PAYMENT - No such payment on this PVT');
  ELSE
    CALL pay_UndoPayment('Ticket', v_TicketID, v_PaymentID);
    CALL core_RecordEvent('Ticket', v_TicketID, NULL, p_dt_EventDateTime, NULL, NULL, NULL, 'UnPaid',
      CONCAT('External payment undone (', COALESCE(p_nv_PaymentIdentifier, ''), ')'), NULL, NULL, NULL, NULL, v_EventID);
    CALL pay_ADPAnswer(v_TicketID, 100, 'INFO', 'UNPAID - Payment undone');
  END IF;
END //

-- A ticket's status for the external services: Code 100 INFO with OPEN/PAID/CLOSED and the balance; 101 ERROR when
-- there is no such ticket.
CREATE PROCEDURE GTKT_SP_ADP_GetPVTStatus(p_nv_TicketNumber VARCHAR(50))
BEGIN
  DECLARE v_TicketID BIGINT;
  DECLARE v_Message VARCHAR(400);
  SELECT t.int_TicketID, CONCAT(CASE WHEN t.bit_Cancelled OR COALESCE(s.bit_FinishState, 0) THEN 'CLOSED'
      WHEN t.mon_Balance <= 0 THEN 'PAID' ELSE 'OPEN' END, ' - Balance ', FORMAT(t.mon_Balance, 2))
    INTO v_TicketID, v_Message
  FROM tbl_Ticket t LEFT JOIN tbl_Stage s ON s.int_StageID = t.int_StageID WHERE t.nv_PCNNumber = p_nv_TicketNumber;
  IF v_TicketID IS NULL THEN
    CALL pay_ADPAnswer(NULL, 101, 'ERROR', 'NOT_FOUND - No PVT with this number');
  ELSE
    CALL pay_ADPAnswer(v_TicketID, 100, 'INFO', v_Message);
  END IF;
END //

DELIMITER ;
