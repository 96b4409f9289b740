-- Letters, mail merge and printing: letters out (queued for the mail merge with their address, signatory and
-- document) and letters in (documents received) on tickets and permits; the mail merge runs that print them and
-- move their tickets or permits on; the automated printer configuration and the print-job monitor of those runs.
USE torriza_council;

-- Stages 504..591: a ticket or permit whose letter was printed by a mail merge that has no stage of its own in the
-- life cycle (see tbl_MailMergeType and the stages the merges take below); a printed stage that follows a finish
-- stage is one too.
INSERT INTO tbl_Stage (int_StageID, nv_StageName, nv_ObjectType, bit_FinishState) VALUES
  (504, 'CCA TEC out printed', 'Ticket', 0),
  (505, 'WOE TEC out printed', 'Ticket', 0),
  (506, 'Application for warrant printed', 'Ticket', 0),
  (507, 'Order for recovery printed', 'Ticket', 0),
  (508, 'Warrant of execution printed', 'Ticket', 0),
  (509, 'Bailiff instruction printed', 'Ticket', 0),
  (510, 'Appeal acceptance printed', 'Ticket', 1),
  (511, 'Appeal rejection printed', 'Ticket', 0),
  (512, 'Notice of acceptance printed', 'Ticket', 0),
  (513, 'Notice of rejection printed', 'Ticket', 0),
  (514, 'Evidence pack printed', 'Ticket', 0),
  (515, 'TEC acceptance printed', 'Ticket', 1),
  (516, 'TEC rejection printed', 'Ticket', 0),
  (517, 'TEC stat dec acceptance printed', 'Ticket', 1),
  (518, 'TEC stat dec rejection printed', 'Ticket', 0),
  (519, '1984 NTO printed', 'Ticket', 0),
  (520, '1984 NTO reminder printed', 'Ticket', 0),
  (521, '1984 NIP printed', 'Ticket', 0),
  (522, 'CCTV PCN printed', 'Ticket', 0),
  (526, 'Order for recovery printed (TMA 2004)', 'Ticket', 0),
  (527, 'Warrant of execution printed (TMA 2004)', 'Ticket', 0),
  (528, 'Bailiff instruction printed (TMA 2004)', 'Ticket', 0),
  (529, 'Appeal acceptance printed (TMA 2004)', 'Ticket', 1),
  (530, 'Appeal rejection printed (TMA 2004)', 'Ticket', 0),
  (531, 'Notice of acceptance printed (TMA 2004)', 'Ticket', 0),
  (532, 'Notice of rejection printed (TMA 2004)', 'Ticket', 0),
  (533, 'Evidence pack printed (TMA 2004)', 'Ticket', 0),
  (534, 'TEC out of time acceptance printed (TMA 2004)', 'Ticket', 1),
  (535, 'TEC out of time rejection printed (TMA 2004)', 'Ticket', 0),
  (536, 'TEC stat dec acceptance printed (TMA 2004)', 'Ticket', 1),
  (537, 'TEC stat dec rejection printed (TMA 2004)', 'Ticket', 0),
  (538, 'Appeal not contested letter printed', 'Ticket', 0),
  (539, 'Appeal postponement request printed', 'Ticket', 0),
  (540, 'Application for warrant printed (TMA 2004)', 'Ticket', 0),
  (541, 'Appeal not contested letter printed (TMA 2004)', 'Ticket', 0),
  (542, 'Appeal postponement request printed (TMA 2004)', 'Ticket', 0),
  (543, 'Appeal contested letter printed', 'Ticket', 0),
  (544, 'Appeal contested letter printed (TMA 2004)', 'Ticket', 0),
  (545, 'CCTV moving contravention PCN printed', 'Ticket', 0),
  (546, 'CCTV bus lane PCN printed', 'Ticket', 0),
  (547, 'CCTV bus lane enforcement notice printed', 'Ticket', 0),
  (548, 'PCN not served letter printed', 'Ticket', 0),
  (550, 'Informal representation acceptance printed', 'Ticket', 1),
  (551, 'Informal representation rejection printed', 'Ticket', 0),
  (552, 'Informal representation out of time letter printed', 'Ticket', 0),
  (553, 'Formal representation acknowledgement printed', 'Ticket', 0),
  (554, 'Pre-debt registration reminder printed', 'Ticket', 0),
  (555, 'Pre-debt registration reminder printed (TMA 2004)', 'Ticket', 0),
  (556, 'Formal representation out of time letter printed', 'Ticket', 0),
  (557, 'PCN cancelled letter printed', 'Ticket', 1);
INSERT INTO tbl_Stage (int_StageID, nv_StageName, nv_ObjectType, bit_FinishState) VALUES
  (591, 'Permit issue letter printed', 'Permit', 0);

-- The Code 12 (adjusted) charge of a word letter is applied once to a ticket or permit.
ALTER TABLE tbl_Ticket ADD COLUMN IF NOT EXISTS bit_AdjustedCharge BIT NOT NULL DEFAULT 0;
ALTER TABLE tbl_Permit ADD COLUMN IF NOT EXISTS bit_AdjustedCharge BIT NOT NULL DEFAULT 0;

-- Letters out ('Queued' until a mail merge prints them) and in ('Received'), each with the event that made it.
CREATE TABLE tbl_Letter (
  int_LetterID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_EventID BIGINT,
  nv_Direction VARCHAR(3) NOT NULL,
  nv_LetterType VARCHAR(100) NOT NULL,
  nv_Status VARCHAR(20) NOT NULL,
  int_AttendantID INT,
  dt_EventDateTime DATETIME,
  nt_MergeText TEXT,
  nt_LetterContent TEXT,
  nv_CorrespondenceName VARCHAR(100), nv_CorrespondenceAddr1 VARCHAR(100), nv_CorrespondenceAddr2 VARCHAR(100),
  nv_CorrespondenceAddr3 VARCHAR(100), nv_CorrespondenceAddr4 VARCHAR(100), nv_CorrespondenceAddr5 VARCHAR(100),
  nv_CorrespondencePostCode VARCHAR(100), nv_CorrespondenceCountry VARCHAR(100),
  nv_SignatoryName VARCHAR(100), nv_SignatoryTitle VARCHAR(100), nv_SignatoryPhoneNumber VARCHAR(100),
  bit_Address BIT NOT NULL DEFAULT 0,
  int_StoredMIMEType INT, int_OutputMIMEType INT, nv_OriginalFileName VARCHAR(500), vb_StoredData LONGBLOB,
  int_MailMergeRunID BIGINT,
  dt_Printed DATETIME,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

-- Every mail merge procedure: the objects it takes, the stage it moves them to (NULL: the caller names it, or
-- none), the status of their events, and whether it prints queued letters rather than objects.
CREATE TABLE tbl_MailMergeType (
  nv_ProcName VARCHAR(100) PRIMARY KEY,
  nv_MailMerge VARCHAR(100) NOT NULL,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ToStageID INT,
  nv_Status VARCHAR(200),
  bit_Letters BIT NOT NULL DEFAULT 0
);

-- A mail merge run: the merged document, waiting for the automated printer ('Pending') until the print-job
-- monitor marks it 'Printed'. tbl_MailMergeItem holds the tickets or permits it took and their events.
CREATE TABLE tbl_MailMergeRun (
  int_MailMergeRunID BIGINT AUTO_INCREMENT PRIMARY KEY,
  nv_ProcName VARCHAR(100) NOT NULL,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_OrganisationID INT,
  int_AttendantID INT,
  dt_EventDateTime DATETIME,
  int_StoredMIMEType INT, int_OutputMIMEType INT, nv_OriginalFileName VARCHAR(500), vb_StoredData LONGBLOB,
  nv_OutputFileType VARCHAR(20), nv_TecFileName VARCHAR(500), vb_TecDataFile LONGBLOB, nv_MessageID VARCHAR(100),
  nv_CaseHearingDate VARCHAR(50), dt_WarrantConfirmed DATETIME,
  int_ObjectCount INT NOT NULL DEFAULT 0,
  nv_PrintStatus VARCHAR(20) NOT NULL DEFAULT 'Pending',
  nv_PrinterName VARCHAR(100),
  dt_Printed DATETIME,
  dt_Created DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE tbl_MailMergeItem (
  int_MailMergeRunID BIGINT NOT NULL,
  nv_ObjectType VARCHAR(50) NOT NULL,
  int_ObjectID BIGINT NOT NULL,
  int_EventID BIGINT,
  PRIMARY KEY (int_MailMergeRunID, nv_ObjectType, int_ObjectID)
);

-- Each organisation's automated printing parameters (XML as the client sends it).
CREATE TABLE tbl_AutomatedPrinterConfiguration (
  int_OrganisationID INT PRIMARY KEY,
  nt_AutomatedPrintingParam TEXT,
  dt_Modified DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

INSERT INTO tbl_MailMergeType (nv_ProcName, nv_MailMerge, nv_ObjectType, int_ToStageID, nv_Status, bit_Letters) VALUES
  ('GTKT_SP_CorrespondenceMailMerge', 'Letter', 'Ticket', NULL, 'Letter printed', 1),
  ('GTKT_SP_NTOMailMerge', 'NTO', 'Ticket', 101, 'Notice to owner printed', 0),
  ('GTKT_SP_ChargeCertificateMailMerge', 'ChargeCert', 'Ticket', 103, 'Charge certificate printed', 0),
  ('GTKT_SP_DebtRegistrationMailMerge', 'DREG', 'Ticket', 104, 'Debt registration printed', 0),
  ('GTKT_SP_CCATecOutMailMerge', 'CCATecOut', 'Ticket', 504, 'CCA TEC out printed', 0),
  ('GTKT_SP_WOETecOutMailMerge', 'WOETecOut', 'Ticket', 505, 'WOE TEC out printed', 0),
  ('GTKT_SP_AFWMailMerge', 'AFW', 'Ticket', 506, 'Application for warrant printed', 0),
  ('GTKT_SP_OFRMailMerge', 'OFR', 'Ticket', 507, 'Order for recovery printed', 0),
  ('GTKT_SP_WOEMailMerge', 'WOE', 'Ticket', 508, 'Warrant of execution printed', 0),
  ('GTKT_SP_BailiffInstMailMerge', 'BailiffInst', 'Ticket', 509, 'Bailiff instruction printed', 0),
  ('GTKT_SP_AppealAccMailMerge', 'AppealAcc', 'Ticket', 510, 'Appeal acceptance printed', 0),
  ('GTKT_SP_AppealRejMailMerge', 'AppealRej', 'Ticket', 511, 'Appeal rejection printed', 0),
  ('GTKT_SP_NoticeAccMailMerge', 'NoticeAcc', 'Ticket', 512, 'Notice of acceptance printed', 0),
  ('GTKT_SP_NoticeRejMailMerge', 'NoticeRej', 'Ticket', 513, 'Notice of rejection printed', 0),
  ('GTKT_SP_EvidPackMailMerge', 'EvidPack', 'Ticket', 514, 'Evidence pack printed', 0),
  ('GTKT_SP_TECAcceptMailMerge', 'TECAccept', 'Ticket', 515, 'TEC acceptance printed', 0),
  ('GTKT_SP_TECRejectMailMerge', 'TECReject', 'Ticket', 516, 'TEC rejection printed', 0),
  ('GTKT_SP_PermitCorrespondenceMailMerge', 'PermitLetter', 'Permit', NULL, 'Letter printed', 1),
  ('GTKT_SP_PermitIssueMailMerge', 'PermitIssue', 'Permit', 591, 'Permit issue letter printed', 0),
  ('GTKT_SP_TECAcceptStatDecMailMerge', 'TECAcceptStatDec', 'Ticket', 517, 'TEC stat dec acceptance printed', 0),
  ('GTKT_SP_TECRejectStatDecMailMerge', 'TECRejectStatDec', 'Ticket', 518, 'TEC stat dec rejection printed', 0),
  ('GTKT_SP_1984NTOMailMerge', '1984NTO', 'Ticket', 519, '1984 NTO printed', 0),
  ('GTKT_SP_1984NTOReminderMailMerge', '1984NTOReminder', 'Ticket', 520, '1984 NTO reminder printed', 0),
  ('GTKT_SP_1984NIPMailMerge', '1984NIP', 'Ticket', 521, '1984 NIP printed', 0),
  ('GTKT_SP_CCTVPCNMailMerge', 'CCTVPCN', 'Ticket', 522, 'CCTV PCN printed', 0),
  ('GTKT_SP_NTOMailMergeTMA2004', 'NTOTMA2004', 'Ticket', 400, 'Notice to owner printed (TMA 2004)', 0),
  ('GTKT_SP_ChargeCertificateMailMergeTMA2004', 'ChargeCertTMA2004', 'Ticket', 404, 'Charge certificate printed (TMA 2004)', 0),
  ('GTKT_SP_DREGMailMergeTMA2004', 'DREGTMA2004', 'Ticket', 405, 'Debt registration printed (TMA 2004)', 0),
  ('GTKT_SP_OFRMailMergeTMA2004', 'OFRTMA2004', 'Ticket', 526, 'Order for recovery printed (TMA 2004)', 0),
  ('GTKT_SP_WOEMailMergeTMA2004', 'WOETMA2004', 'Ticket', 527, 'Warrant of execution printed (TMA 2004)', 0),
  ('GTKT_SP_BailiffInstMailMergeTMA2004', 'BailiffInstTMA2004', 'Ticket', 528, 'Bailiff instruction printed (TMA 2004)', 0),
  ('GTKT_SP_AppealAccMailMergeTMA2004', 'AppealAccTMA2004', 'Ticket', 529, 'Appeal acceptance printed (TMA 2004)', 0),
  ('GTKT_SP_AppealRejMailMergeTMA2004', 'AppealRejTMA2004', 'Ticket', 530, 'Appeal rejection printed (TMA 2004)', 0),
  ('GTKT_SP_NoticeAccMailMergeTMA2004', 'NoticeAccTMA2004', 'Ticket', 531, 'Notice of acceptance printed (TMA 2004)', 0),
  ('GTKT_SP_NoticeRejMailMergeTMA2004', 'NoticeRejTMA2004', 'Ticket', 532, 'Notice of rejection printed (TMA 2004)', 0),
  ('GTKT_SP_EvidPackMailMergeTMA2004', 'EvidPackTMA2004', 'Ticket', 533, 'Evidence pack printed (TMA 2004)', 0),
  ('GTKT_SP_TECAcceptOOTMailMergeTMA2004', 'TECAcceptOOTTMA2004', 'Ticket', 534, 'TEC out of time acceptance printed (TMA 2004)', 0),
  ('GTKT_SP_TECRejectOOTMailMergeTMA2004', 'TECRejectOOTTMA2004', 'Ticket', 535, 'TEC out of time rejection printed (TMA 2004)', 0),
  ('GTKT_SP_TECAcceptStatDecMailMergeTMA2004', 'TECAcceptStatDecTMA2004', 'Ticket', 536, 'TEC stat dec acceptance printed (TMA 2004)', 0),
  ('GTKT_SP_TECRejectStatDecMailMergeTMA2004', 'TECRejectStatDecTMA2004', 'Ticket', 537, 'TEC stat dec rejection printed (TMA 2004)', 0),
  ('GTKT_SP_AppealNotContestedMailMerge', 'ANC', 'Ticket', 538, 'Appeal not contested letter printed', 0),
  ('GTKT_SP_AppealPostponementRequestMailMerge', 'APR', 'Ticket', 539, 'Appeal postponement request printed', 0),
  ('GTKT_SP_AFWMailMergeTMA2004', 'AFWTMA2004', 'Ticket', 540, 'Application for warrant printed (TMA 2004)', 0),
  ('GTKT_SP_AppealNotContestedMailMergeTMA2004', 'ANCTMA2004', 'Ticket', 541, 'Appeal not contested letter printed (TMA 2004)', 0),
  ('GTKT_SP_AppealPostponementRequestMailMergeTMA2004', 'APRTMA2004', 'Ticket', 542, 'Appeal postponement request printed (TMA 2004)', 0),
  ('GTKT_SP_AppealContestedMailMerge', 'AC', 'Ticket', 543, 'Appeal contested letter printed', 0),
  ('GTKT_SP_AppealContestedMailMergeTMA2004', 'ACTMA2004', 'Ticket', 544, 'Appeal contested letter printed (TMA 2004)', 0),
  ('GTKT_SP_CCTVMovingContraventionPCNMailMerge', 'CCTVMovingContravention', 'Ticket', 545, 'CCTV moving contravention PCN printed', 0),
  ('GTKT_SP_CCTVBusLaneContraventionPCNMailMerge', 'CCTVBusLaneContravention', 'Ticket', 546, 'CCTV bus lane PCN printed', 0),
  ('GTKT_SP_CCTVBusLaneEnforcementNoticeMailMerge', 'CCTVBusLaneEnforcementNotice', 'Ticket', 547, 'CCTV bus lane enforcement notice printed', 0),
  ('GTKT_SP_PCNNotServedMailMerge', 'PCNNotServed', 'Ticket', 548, 'PCN not served letter printed', 0),
  ('GTKT_SP_InformalRepresentationAckMailMerge', 'IRA', 'Ticket', 352, 'Informal representation acknowledgement printed', 0),
  ('GTKT_SP_IRAcceptedMailMerge', 'IRAcc', 'Ticket', 550, 'Informal representation acceptance printed', 0),
  ('GTKT_SP_IRRejectedMailMerge', 'IRRej', 'Ticket', 551, 'Informal representation rejection printed', 0),
  ('GTKT_SP_IRReceivedTimeExpiredMailMerge', 'IRReceivedTimeExp', 'Ticket', 552, 'Informal representation out of time letter printed', 0),
  ('GTKT_SP_FormalRepresentationAckMailMerge', 'FRA', 'Ticket', 553, 'Formal representation acknowledgement printed', 0),
  ('GTKT_SP_PreDebtRegReminderMailMerge', 'PreDebt', 'Ticket', 554, 'Pre-debt registration reminder printed', 0),
  ('GTKT_SP_PreDebtRegReminderMailMergeTMA2004', 'PreDebtTMA2004', 'Ticket', 555, 'Pre-debt registration reminder printed (TMA 2004)', 0),
  ('GTKT_SP_FRTimeExpiredMailMerge', 'FRTimeExp', 'Ticket', 556, 'Formal representation out of time letter printed', 0),
  ('GTKT_SP_PCNCancelledLetterOutMailMerge', 'PCNCancelledLetterOut', 'Ticket', 557, 'PCN cancelled letter printed', 0);
INSERT INTO tbl_MailMergeType (nv_ProcName, nv_MailMerge, nv_ObjectType, int_ToStageID, nv_Status, bit_Letters) VALUES
  ('GTKT_SP_CorrespondenceMailMergeEventEntry', 'Letter', 'Ticket', NULL, 'Letter printed', 1),
  ('GTKT_SP_PermitCorrespondenceMailMergeEventEntry', 'PermitLetter', 'Permit', NULL, 'Letter printed', 1),
  ('GTKT_SP_MailMergeEventEntry', 'MailMerges', 'Ticket', NULL, 'Mail merge printed', 0),
  ('GTKT_SP_PermitIssueMailMergeEventEntry', 'PermitIssue', 'Permit', NULL, 'Permit issue letter printed', 0),
  ('GTKT_SP_PermitMailMergeEventEntry', 'PermitRenewalReminder', 'Permit', NULL, 'Permit renewal reminder printed', 0);

-- The life-cycle stages at which tickets wait for each merge's letter (permits wait for their issue letter at 'Permit
-- issued', db/70_permits.sql). A merge moves them from there to its stage: a stage of the life cycle, or its own
-- printed stage, which leads on as the stage it came from did.
CREATE TEMPORARY TABLE tmp_MergeWait (nv_MailMerge VARCHAR(100), int_StageID INT);
INSERT INTO tmp_MergeWait VALUES
  ('NTO', 100), ('NTO', 102), ('ChargeCert', 101), ('DREG', 103), ('CCATecOut', 103), ('WOETecOut', 111),
  ('AFW', 104), ('OFR', 104), ('WOE', 111), ('BailiffInst', 106), ('AppealAcc', 308), ('AppealRej', 309),
  ('NoticeAcc', 302), ('NoticeRej', 303), ('EvidPack', 305), ('TECAccept', 315), ('TECReject', 316),
  ('TECAcceptStatDec', 313), ('TECRejectStatDec', 314), ('1984NTO', 100), ('1984NTOReminder', 100), ('1984NIP', 100),
  ('CCTVPCN', 100), ('NTOTMA2004', 100), ('NTOTMA2004', 402), ('NTOTMA2004', 403), ('ChargeCertTMA2004', 400),
  ('DREGTMA2004', 404), ('OFRTMA2004', 405), ('WOETMA2004', 406), ('BailiffInstTMA2004', 407),
  ('AppealAccTMA2004', 364), ('AppealRejTMA2004', 365), ('NoticeAccTMA2004', 357), ('NoticeRejTMA2004', 358),
  ('EvidPackTMA2004', 360), ('TECAcceptOOTTMA2004', 371), ('TECRejectOOTTMA2004', 372),
  ('TECAcceptStatDecTMA2004', 369), ('TECRejectStatDecTMA2004', 370), ('ANC', 306), ('APR', 307),
  ('AFWTMA2004', 405), ('ANCTMA2004', 361), ('APRTMA2004', 362), ('AC', 305), ('ACTMA2004', 360),
  ('CCTVMovingContravention', 100), ('CCTVBusLaneContravention', 100), ('CCTVBusLaneEnforcementNotice', 100),
  ('PCNNotServed', 408), ('IRA', 351), ('IRAcc', 353), ('IRRej', 354), ('IRReceivedTimeExp', 351), ('FRA', 355),
  ('PreDebt', 103), ('PreDebtTMA2004', 404), ('FRTimeExp', 355), ('PCNCancelledLetterOut', 108);
INSERT IGNORE INTO tbl_NextStage (int_StageID, int_NextStageID)
  SELECT w.int_StageID, m.int_ToStageID FROM tmp_MergeWait w JOIN tbl_MailMergeType m ON m.nv_MailMerge = w.nv_MailMerge;
INSERT IGNORE INTO tbl_NextStage (int_StageID, int_NextStageID)
  SELECT m.int_ToStageID, n.int_NextStageID FROM tmp_MergeWait w JOIN tbl_MailMergeType m ON m.nv_MailMerge = w.nv_MailMerge
    JOIN tbl_NextStage n ON n.int_StageID = w.int_StageID
  WHERE m.int_ToStageID BETWEEN 504 AND 557 AND n.int_NextStageID <> m.int_ToStageID;
DROP TEMPORARY TABLE tmp_MergeWait;

-- From every open ticket stage a ticket may be written off (107), cancelled (108, 110) or closed (109), as from the
-- first stages of the life cycle; a ticket written off may go back to the stage it came from.
INSERT IGNORE INTO tbl_NextStage (int_StageID, int_NextStageID)
  SELECT s.int_StageID, n.int_StageID FROM tbl_Stage s JOIN tbl_Stage n ON n.int_StageID IN (107, 108, 109, 110)
  WHERE s.nv_ObjectType = 'Ticket' AND s.bit_FinishState = 0 AND s.int_StageID <> n.int_StageID;
INSERT IGNORE INTO tbl_NextStage (int_StageID, int_NextStageID) SELECT 107, int_StageID FROM tbl_NextStage WHERE int_NextStageID = 107;

DELIMITER //

-- The stage of a ticket or permit, NULL when there is none or it is cancelled (with p_Cancelled: a ticket not cancelled).
CREATE FUNCTION letters_StageOf(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_Cancelled BOOL) RETURNS INT
  READS SQL DATA
BEGIN
  DECLARE v_Stage INT;
  IF p_ObjectType = 'Ticket' THEN
    SELECT IF(bit_Cancelled <> p_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Ticket WHERE int_TicketID = p_ObjectID;
  ELSE
    SELECT IF(bit_Cancelled, NULL, int_StageID) INTO v_Stage FROM tbl_Permit WHERE int_PermitID = p_ObjectID;
  END IF;
  RETURN v_Stage;
END //

-- Fills the temporary table tmp_letters_ids with the ids of a comma-separated list, each once, in list order.
CREATE PROCEDURE letters_SplitIds(p_List TEXT)
BEGIN
  DECLARE v_List TEXT DEFAULT CONCAT(REPLACE(COALESCE(p_List, ''), ' ', ''), ',');
  DECLARE v_Item VARCHAR(40);
  DROP TEMPORARY TABLE IF EXISTS tmp_letters_ids;
  CREATE TEMPORARY TABLE tmp_letters_ids (n INT AUTO_INCREMENT PRIMARY KEY, id BIGINT NOT NULL, UNIQUE KEY (id));
  WHILE v_List <> '' DO
    SET v_Item = SUBSTRING_INDEX(v_List, ',', 1);
    SET v_List = SUBSTRING(v_List, LENGTH(v_Item) + 2);
    IF v_Item REGEXP '^[0-9]+$' THEN
      INSERT IGNORE INTO tmp_letters_ids (id) VALUES (CAST(v_Item AS UNSIGNED));
    END IF;
  END WHILE;
END //

-- Queues a letter out for the mail merge with its address, signatory, merge text and document.
CREATE PROCEDURE letters_QueueLetter(p_ObjectType VARCHAR(50), p_LetterType VARCHAR(100), p_ObjectID BIGINT,
  p_EventID BIGINT, p_AttendantID INT, p_EventDateTime DATETIME, p_MergeText TEXT, p_Content TEXT, p_Name VARCHAR(100),
  p_Addr1 VARCHAR(100), p_Addr2 VARCHAR(100), p_Addr3 VARCHAR(100), p_Addr4 VARCHAR(100), p_Addr5 VARCHAR(100),
  p_PostCode VARCHAR(100), p_Country VARCHAR(100), p_SignatoryName VARCHAR(100), p_SignatoryTitle VARCHAR(100),
  p_SignatoryPhone VARCHAR(100), p_Address BIT, p_StoredMIME INT, p_OutputMIME INT, p_FileName VARCHAR(500),
  p_Data LONGBLOB)
BEGIN
  INSERT INTO tbl_Letter (nv_ObjectType, int_ObjectID, int_EventID, nv_Direction, nv_LetterType, nv_Status, int_AttendantID,
    dt_EventDateTime, nt_MergeText, nt_LetterContent, nv_CorrespondenceName, nv_CorrespondenceAddr1, nv_CorrespondenceAddr2,
    nv_CorrespondenceAddr3, nv_CorrespondenceAddr4, nv_CorrespondenceAddr5, nv_CorrespondencePostCode,
    nv_CorrespondenceCountry, nv_SignatoryName, nv_SignatoryTitle, nv_SignatoryPhoneNumber, bit_Address,
    int_StoredMIMEType, int_OutputMIMEType, nv_OriginalFileName, vb_StoredData)
  VALUES (p_ObjectType, p_ObjectID, p_EventID, 'Out', p_LetterType, 'Queued', p_AttendantID, COALESCE(p_EventDateTime, NOW()),
    p_MergeText, p_Content, p_Name, p_Addr1, p_Addr2, p_Addr3, p_Addr4, p_Addr5, p_PostCode, p_Country,
    p_SignatoryName, p_SignatoryTitle, p_SignatoryPhone, COALESCE(p_Address, 0), p_StoredMIME, p_OutputMIME,
    NULLIF(p_FileName, ''), p_Data);
END //

-- Assigns a ticket to a user when one is named.
CREATE PROCEDURE letters_Assign(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_AssignedTo INT)
BEGIN
  IF p_ObjectType = 'Ticket' AND p_AssignedTo IS NOT NULL THEN
    UPDATE tbl_Ticket SET int_AssignedTo = p_AssignedTo WHERE int_TicketID = p_ObjectID;
  END IF;
END //

-- A letter out on a ticket or permit: the object must be at the stage the caller saw (001); with a next stage it
-- moves there (100 when not allowed); the event is recorded with its notes, the ticket assigned when asked, and
-- the letter queued for the mail merge. Returns the event id.
CREATE PROCEDURE letters_LetterOut(p_ObjectType VARCHAR(50), p_LetterType VARCHAR(100), p_ObjectID BIGINT, p_StageID INT,
  p_NextStageID INT, p_AttendantID INT, p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_AssignedTo INT,
  p_Status VARCHAR(200), p_Desc VARCHAR(1000), p_EventTypeID INT, p_EventDescID INT, p_OperationID INT,
  p_MergeText TEXT, p_Content TEXT, p_Name VARCHAR(100), p_Addr1 VARCHAR(100), p_Addr2 VARCHAR(100),
  p_Addr3 VARCHAR(100), p_Addr4 VARCHAR(100), p_Addr5 VARCHAR(100), p_PostCode VARCHAR(100), p_Country VARCHAR(100),
  p_SignatoryName VARCHAR(100), p_SignatoryTitle VARCHAR(100), p_SignatoryPhone VARCHAR(100), p_Address BIT,
  p_StoredMIME INT, p_OutputMIME INT, p_FileName VARCHAR(500), p_Data LONGBLOB)
BEGIN
  DECLARE v_Event BIGINT;
  CALL core_Action(p_ObjectType, p_ObjectID, p_StageID, p_NextStageID, p_AttendantID, p_EventDateTime, p_Notes,
    p_ReasonID, COALESCE(NULLIF(p_Status, ''), p_LetterType), NULLIF(p_Desc, ''), NULLIF(p_EventTypeID, 0),
    NULLIF(p_EventDescID, 0), NULLIF(p_OperationID, 0), v_Event);
  CALL letters_Assign(p_ObjectType, p_ObjectID, p_AssignedTo);
  CALL letters_QueueLetter(p_ObjectType, p_LetterType, p_ObjectID, v_Event, p_AttendantID, p_EventDateTime, p_MergeText,
    p_Content, p_Name, p_Addr1, p_Addr2, p_Addr3, p_Addr4, p_Addr5, p_PostCode, p_Country, p_SignatoryName,
    p_SignatoryTitle, p_SignatoryPhone, p_Address, p_StoredMIME, p_OutputMIME, p_FileName, p_Data);
  SELECT CAST(v_Event AS CHAR);
END //

-- A letter in on a ticket or permit: the object must be at the stage the caller saw (001); the event is recorded
-- with its notes, the ticket assigned when asked, and the received document kept. Returns the event id.
CREATE PROCEDURE letters_LetterIn(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_StageID INT, p_AttendantID INT,
  p_EventDateTime DATETIME, p_Notes TEXT, p_ReasonID INT, p_AssignedTo INT, p_FileName VARCHAR(500), p_Document LONGBLOB)
BEGIN
  DECLARE v_Event BIGINT;
  CALL core_Action(p_ObjectType, p_ObjectID, p_StageID, NULL, p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID,
    'Letter in', NULL, NULL, NULL, NULL, v_Event);
  CALL letters_Assign(p_ObjectType, p_ObjectID, p_AssignedTo);
  INSERT INTO tbl_Letter (nv_ObjectType, int_ObjectID, int_EventID, nv_Direction, nv_LetterType, nv_Status, int_AttendantID,
    dt_EventDateTime, nv_OriginalFileName, vb_StoredData)
  VALUES (p_ObjectType, p_ObjectID, v_Event, 'In', 'LetterIn', 'Received', p_AttendantID, COALESCE(p_EventDateTime, NOW()),
    p_FileName, p_Document);
  SELECT CAST(v_Event AS CHAR);
END //

-- A word letter on a ticket or permit. The object must be at the stage the caller saw (001). A Code 12 (adjusted)
-- charge is applied once ('002|' and the PCN or permit number when it has one already). The operation
-- 'ReturnToPreviousStage' sends it back to its previous stage (003 when there is none); otherwise, when the stage
-- is to be saved, it moves to the next stage (100 when not allowed). The event is recorded and the letter queued.
CREATE PROCEDURE letters_WordLetter(p_ObjectType VARCHAR(50), p_ObjectID BIGINT, p_StageID INT, p_NextStage INT,
  p_SaveStage BIT, p_Operation VARCHAR(100), p_AdjustedCharge BIT, p_AttendantID INT, p_EventDateTime DATETIME,
  p_Notes TEXT, p_ReasonID INT, p_AssignedTo INT, p_Status VARCHAR(200), p_Desc VARCHAR(1000), p_EventTypeID INT,
  p_EventDescID INT, p_OperationID INT, p_Name VARCHAR(100), p_Addr1 VARCHAR(100), p_Addr2 VARCHAR(100),
  p_Addr3 VARCHAR(100), p_Addr4 VARCHAR(100), p_Addr5 VARCHAR(100), p_PostCode VARCHAR(100), p_Country VARCHAR(100),
  p_Address BIT, p_StoredMIME INT, p_OutputMIME INT, p_FileName VARCHAR(500), p_Data LONGBLOB)
BEGIN
  DECLARE v_Event BIGINT;
  DECLARE v_Previous INT;
  DECLARE v_Applied INT;
  DECLARE v_Number VARCHAR(50);
  CALL core_CheckStage(p_ObjectType, p_ObjectID, p_StageID);
  IF p_ObjectType = 'Ticket' THEN
    SELECT int_PreviousStageID, bit_AdjustedCharge, nv_PCNNumber INTO v_Previous, v_Applied, v_Number
      FROM tbl_Ticket WHERE int_TicketID = p_ObjectID;
  ELSE
    SELECT int_PreviousStageID, bit_AdjustedCharge, nv_PermitNumber INTO v_Previous, v_Applied, v_Number
      FROM tbl_Permit WHERE int_PermitID = p_ObjectID;
  END IF;
  IF p_AdjustedCharge = 1 AND v_Applied = 1 THEN
    SET v_Number = CONCAT('002|', COALESCE(v_Number, p_ObjectID));
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = v_Number;
  END IF;
  IF p_Operation = 'ReturnToPreviousStage' THEN
    IF v_Previous IS NULL THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '003';
    END IF;
    IF p_ObjectType = 'Ticket' THEN
      UPDATE tbl_Ticket SET int_StageID = v_Previous, int_PreviousStageID = p_StageID WHERE int_TicketID = p_ObjectID;
    ELSE
      UPDATE tbl_Permit SET int_StageID = v_Previous, int_PreviousStageID = p_StageID WHERE int_PermitID = p_ObjectID;
    END IF;
    CALL core_RecordEvent(p_ObjectType, p_ObjectID, p_AttendantID, p_EventDateTime, p_StageID, v_Previous, p_ReasonID,
      COALESCE(NULLIF(p_Status, ''), 'WordLetter'), NULLIF(p_Desc, ''), NULLIF(p_EventTypeID, 0), NULLIF(p_EventDescID, 0),
      NULLIF(p_OperationID, 0), p_Notes, v_Event);
    CALL letters_Assign(p_ObjectType, p_ObjectID, p_AssignedTo);
    CALL letters_QueueLetter(p_ObjectType, 'WordLetter', p_ObjectID, v_Event, p_AttendantID, p_EventDateTime, NULL, NULL,
      p_Name, p_Addr1, p_Addr2, p_Addr3, p_Addr4, p_Addr5, p_PostCode, p_Country, NULL, NULL, NULL, p_Address,
      p_StoredMIME, p_OutputMIME, p_FileName, p_Data);
    SELECT CAST(v_Event AS CHAR);
  ELSE
    CALL letters_LetterOut(p_ObjectType, 'WordLetter', p_ObjectID, p_StageID, IF(p_SaveStage = 1, p_NextStage, NULL),
      p_AttendantID, p_EventDateTime, p_Notes, p_ReasonID, p_AssignedTo, p_Status, p_Desc, p_EventTypeID, p_EventDescID,
      p_OperationID, NULL, NULL, p_Name, p_Addr1, p_Addr2, p_Addr3, p_Addr4, p_Addr5, p_PostCode, p_Country, NULL, NULL,
      NULL, p_Address, p_StoredMIME, p_OutputMIME, p_FileName, p_Data);
  END IF;
  IF p_AdjustedCharge = 1 THEN
    IF p_ObjectType = 'Ticket' THEN
      UPDATE tbl_Ticket SET bit_AdjustedCharge = 1 WHERE int_TicketID = p_ObjectID;
    ELSE
      UPDATE tbl_Permit SET bit_AdjustedCharge = 1 WHERE int_PermitID = p_ObjectID;
    END IF;
  END IF;
END //

-- A mail merge run of procedure p_Proc (see tbl_MailMergeType). It takes the tickets or permits listed in
-- p_ObjectIDs, or for a letters merge the queued letters listed in p_LetterIDs and their objects. Each object must
-- be at p_MergeStageID when one is given, and its stage must allow the target stage (p_NextStageID when given,
-- else the merge's own) - else 100 and nothing changes. The run keeps the merged document for the printer; each
-- object moves and gets its event; printed letters are marked. Returns the number of objects taken.
CREATE PROCEDURE letters_MailMerge(p_Proc VARCHAR(100), p_ObjectIDs TEXT, p_LetterIDs TEXT, p_AttendantID INT,
  p_EventDateTime DATETIME, p_StoredMIME INT, p_OutputMIME INT, p_FileName VARCHAR(500), p_Data LONGBLOB,
  p_MergeStageID INT, p_NextStageID INT, p_Desc VARCHAR(1000), p_Status VARCHAR(200), p_EventTypeID INT,
  p_EventDescID INT, p_OutputFileType VARCHAR(20), p_OrganisationID INT, p_TecFileName VARCHAR(500), p_TecData LONGBLOB,
  p_MessageID VARCHAR(100), p_CaseHearingDate VARCHAR(50), p_WarrantConfirmed DATETIME)
BEGIN
  DECLARE v_Type VARCHAR(50);
  DECLARE v_Target INT;
  DECLARE v_Status VARCHAR(200);
  DECLARE v_Letters INT;
  DECLARE v_Org INT DEFAULT p_OrganisationID;
  DECLARE v_Run BIGINT;
  DECLARE v_Count INT;
  DECLARE v_N INT DEFAULT 1;
  DECLARE v_ID BIGINT;
  DECLARE v_Event BIGINT;
  DECLARE v_Cancelled BOOL;
  SELECT nv_ObjectType, int_ToStageID, nv_Status, bit_Letters INTO v_Type, v_Target, v_Status, v_Letters
    FROM tbl_MailMergeType WHERE nv_ProcName = p_Proc;
  SET v_Target = COALESCE(NULLIF(p_NextStageID, 0), v_Target);
  -- The cancelled-PCN letter goes to tickets cancelled at the stage it waits at; other merges take open objects.
  SET v_Cancelled = v_Target <=> (SELECT int_ToStageID FROM tbl_MailMergeType WHERE nv_MailMerge = 'PCNCancelledLetterOut');
  IF v_Letters = 1 THEN
    CALL letters_SplitIds(p_LetterIDs);
    DROP TEMPORARY TABLE IF EXISTS tmp_letters_letters;
    CREATE TEMPORARY TABLE tmp_letters_letters AS
      SELECT l.int_LetterID, l.int_ObjectID FROM tbl_Letter l JOIN tmp_letters_ids i ON i.id = l.int_LetterID
      WHERE l.nv_ObjectType = v_Type AND l.nv_Direction = 'Out' AND l.nv_Status = 'Queued';
    CALL letters_SplitIds((SELECT GROUP_CONCAT(DISTINCT int_ObjectID ORDER BY int_ObjectID) FROM tmp_letters_letters));
  ELSE
    CALL letters_SplitIds(p_ObjectIDs);
  END IF;
  IF EXISTS (SELECT 1 FROM tmp_letters_ids i WHERE letters_StageOf(v_Type, i.id, v_Cancelled) IS NULL
       OR (NULLIF(p_MergeStageID, 0) IS NOT NULL AND letters_StageOf(v_Type, i.id, v_Cancelled) <> p_MergeStageID)
       OR (v_Target IS NOT NULL AND letters_StageOf(v_Type, i.id, v_Cancelled) <> v_Target AND NOT EXISTS (SELECT 1
             FROM tbl_NextStage n WHERE n.int_StageID = letters_StageOf(v_Type, i.id, v_Cancelled) AND n.int_NextStageID = v_Target))) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '100';
  END IF;
  IF v_Org IS NULL THEN
    SELECT CAST(SUBSTRING_INDEX(nv_OrganisationIDs, ',', 1) AS INT) INTO v_Org FROM tbl_Attendant WHERE int_AttendantID = p_AttendantID;
  END IF;
  SELECT COUNT(*) INTO v_Count FROM tmp_letters_ids;
  INSERT INTO tbl_MailMergeRun (nv_ProcName, nv_ObjectType, int_OrganisationID, int_AttendantID, dt_EventDateTime,
    int_StoredMIMEType, int_OutputMIMEType, nv_OriginalFileName, vb_StoredData, nv_OutputFileType, nv_TecFileName,
    vb_TecDataFile, nv_MessageID, nv_CaseHearingDate, dt_WarrantConfirmed, int_ObjectCount)
  VALUES (p_Proc, v_Type, v_Org, p_AttendantID, COALESCE(p_EventDateTime, NOW()), p_StoredMIME, p_OutputMIME,
    NULLIF(p_FileName, ''), p_Data, p_OutputFileType, p_TecFileName, p_TecData, p_MessageID, p_CaseHearingDate,
    p_WarrantConfirmed, v_Count);
  SET v_Run = LAST_INSERT_ID();
  WHILE v_N <= v_Count DO
    SELECT id INTO v_ID FROM tmp_letters_ids WHERE n = v_N;
    -- core_Action moves open objects: a cancelled ticket is moved as an open one, then cancelled again.
    UPDATE tbl_Ticket SET bit_Cancelled = 0 WHERE v_Cancelled AND int_TicketID = v_ID;
    CALL core_Action(v_Type, v_ID, letters_StageOf(v_Type, v_ID, FALSE), v_Target, p_AttendantID, p_EventDateTime, NULL, NULL,
      COALESCE(NULLIF(p_Status, ''), v_Status), p_Desc, p_EventTypeID, p_EventDescID, NULL, v_Event);
    UPDATE tbl_Ticket SET bit_Cancelled = 1 WHERE v_Cancelled AND int_TicketID = v_ID;
    INSERT INTO tbl_MailMergeItem (int_MailMergeRunID, nv_ObjectType, int_ObjectID, int_EventID) VALUES (v_Run, v_Type, v_ID, v_Event);
    SET v_N = v_N + 1;
  END WHILE;
  IF v_Letters = 1 THEN
    UPDATE tbl_Letter l JOIN tmp_letters_letters t ON t.int_LetterID = l.int_LetterID
      SET l.nv_Status = 'Printed', l.int_MailMergeRunID = v_Run, l.dt_Printed = COALESCE(p_EventDateTime, NOW());
  END IF;
  SELECT CAST(v_Count AS CHAR);
END //

CREATE PROCEDURE GTKT_SP_CorrespondenceMailMerge(p_nv_ObjectID TEXT, p_nv_CorrespondenceID TEXT, p_int_AttendantID INT,
  p_dt_EventDateTime DATETIME, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50),
  p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_CorrespondenceMailMerge', p_nv_ObjectID, p_nv_CorrespondenceID, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_NTOMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_NTOMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_ChargeCertificateMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_ChargeCertificateMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_DebtRegistrationMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB,
  p_int_OrganisationID INT, p_nv_TecFileName VARCHAR(500))
BEGIN
  CALL letters_MailMerge('GTKT_SP_DebtRegistrationMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, p_int_OrganisationID, p_nv_TecFileName, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_CCATecOutMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_CCATecOutMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_WOETecOutMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_WOETecOutMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AFWMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB,
  p_int_OrganisationID INT, p_nv_TecFileName VARCHAR(500))
BEGIN
  CALL letters_MailMerge('GTKT_SP_AFWMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, p_int_OrganisationID, p_nv_TecFileName, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_OFRMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_OFRMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_WOEMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_WOEMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_BailiffInstMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_BailiffInstMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealAccMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealAccMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealRejMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealRejMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_NoticeAccMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_NoticeAccMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_NoticeRejMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_NoticeRejMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_EvidPackMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_EvidPackMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_TECAcceptMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_TECAcceptMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_TECRejectMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_TECRejectMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_PermitCorrespondenceMailMerge(p_nv_ObjectID TEXT, p_nv_CorrespondenceID TEXT, p_int_AttendantID INT,
  p_dt_EventDateTime DATETIME, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50),
  p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_PermitCorrespondenceMailMerge', p_nv_ObjectID, p_nv_CorrespondenceID, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_PermitIssueMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_PermitIssueMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_TECAcceptStatDecMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_TECAcceptStatDecMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_TECRejectStatDecMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_TECRejectStatDecMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_1984NTOMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_1984NTOMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_1984NTOReminderMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_1984NTOReminderMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_1984NIPMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_1984NIPMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_CCTVPCNMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_CCTVPCNMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_NTOMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_NTOMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_ChargeCertificateMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_ChargeCertificateMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_DREGMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB,
  p_int_OrganisationID INT, p_nv_TecFileName VARCHAR(500))
BEGIN
  CALL letters_MailMerge('GTKT_SP_DREGMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, p_int_OrganisationID, p_nv_TecFileName, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_OFRMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_OFRMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_WOEMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_WOEMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_BailiffInstMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_BailiffInstMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealAccMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealAccMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealRejMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealRejMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_NoticeAccMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_NoticeAccMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_NoticeRejMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_NoticeRejMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_EvidPackMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_EvidPackMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_TECAcceptOOTMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_TECAcceptOOTMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_TECRejectOOTMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_TECRejectOOTMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_TECAcceptStatDecMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_TECAcceptStatDecMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_TECRejectStatDecMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_TECRejectStatDecMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealNotContestedMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealNotContestedMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealPostponementRequestMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealPostponementRequestMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AFWMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB,
  p_int_OrganisationID INT, p_nv_TecFileName VARCHAR(500))
BEGIN
  CALL letters_MailMerge('GTKT_SP_AFWMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, p_int_OrganisationID, p_nv_TecFileName, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealNotContestedMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealNotContestedMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealPostponementRequestMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealPostponementRequestMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealContestedMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealContestedMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_AppealContestedMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_AppealContestedMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_CCTVMovingContraventionPCNMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_CCTVMovingContraventionPCNMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_CCTVBusLaneContraventionPCNMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_CCTVBusLaneContraventionPCNMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_CCTVBusLaneEnforcementNoticeMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_CCTVBusLaneEnforcementNoticeMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_PCNNotServedMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_PCNNotServedMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_InformalRepresentationAckMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_InformalRepresentationAckMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_IRAcceptedMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_IRAcceptedMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_IRRejectedMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_IRRejectedMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_IRReceivedTimeExpiredMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_IRReceivedTimeExpiredMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_FormalRepresentationAckMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_FormalRepresentationAckMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_PreDebtRegReminderMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_PreDebtRegReminderMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_PreDebtRegReminderMailMergeTMA2004(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_PreDebtRegReminderMailMergeTMA2004', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_FRTimeExpiredMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_FRTimeExpiredMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_PCNCancelledLetterOutMailMerge(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB)
BEGIN
  CALL letters_MailMerge('GTKT_SP_PCNCancelledLetterOutMailMerge', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, NULL, NULL, NULL, NULL, NULL,
    NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
END //

-- MailMergeServiceEx: the letters merges and the merges whose stages the caller names.
CREATE PROCEDURE GTKT_SP_CorrespondenceMailMergeEventEntry(p_nv_ObjectID TEXT, p_nv_CorrespondenceID TEXT,
  p_int_AttendantID INT, p_dt_EventDateTime DATETIME, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT,
  p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB, p_int_MergeStageID INT, p_int_NextStageID INT,
  p_nv_Desc VARCHAR(1000), p_nv_Status VARCHAR(20), p_int_EventTypeID INT, p_int_EventDescID INT, p_bit_Payment BIT,
  p_nv_OutputFileType VARCHAR(20), p_int_OrganisationID INT, p_nv_MessageID VARCHAR(100), p_nv_LocaleID VARCHAR(20))
BEGIN
  CALL letters_MailMerge('GTKT_SP_CorrespondenceMailMergeEventEntry', p_nv_ObjectID, p_nv_CorrespondenceID,
    p_int_AttendantID, p_dt_EventDateTime, p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName,
    p_vb_StoredData, p_int_MergeStageID, p_int_NextStageID, p_nv_Desc, p_nv_Status, p_int_EventTypeID,
    p_int_EventDescID, p_nv_OutputFileType, p_int_OrganisationID, NULL, NULL, p_nv_MessageID, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_PermitCorrespondenceMailMergeEventEntry(p_nv_ObjectID TEXT, p_nv_CorrespondenceID TEXT,
  p_int_AttendantID INT, p_dt_EventDateTime DATETIME, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT,
  p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB, p_int_MergeStageID INT, p_int_NextStageID INT,
  p_nv_Desc VARCHAR(1000), p_nv_Status VARCHAR(20), p_int_EventTypeID INT, p_int_EventDescID INT, p_bit_Payment BIT,
  p_nv_OutputFileType VARCHAR(20), p_int_OrganisationID INT, p_nv_MessageID VARCHAR(100), p_nv_LocaleID VARCHAR(20))
BEGIN
  CALL letters_MailMerge('GTKT_SP_PermitCorrespondenceMailMergeEventEntry', p_nv_ObjectID, p_nv_CorrespondenceID,
    p_int_AttendantID, p_dt_EventDateTime, p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName,
    p_vb_StoredData, p_int_MergeStageID, p_int_NextStageID, p_nv_Desc, p_nv_Status, p_int_EventTypeID,
    p_int_EventDescID, p_nv_OutputFileType, p_int_OrganisationID, NULL, NULL, p_nv_MessageID, NULL, NULL);
END //

CREATE PROCEDURE GTKT_SP_MailMergeEventEntry(p_nv_ObjectID TEXT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB,
  p_int_MergeStageID INT, p_int_NextStageID INT, p_nv_Desc VARCHAR(1000), p_nv_Status VARCHAR(20),
  p_int_EventTypeID INT, p_int_EventDescID INT, p_bit_Payment BIT, p_nv_OutputFileType VARCHAR(20),
  p_int_OrganisationID INT, p_nv_TecFileName VARCHAR(500), p_nv_MessageID VARCHAR(100), p_nv_LocaleID VARCHAR(20),
  p_dt_CaseHearingDate VARCHAR(50), p_dt_CaseHearingDateValue DATETIME, p_bitCalendarVisible BIT, p_bitTimeVisible BIT,
  p_varTecDataFile LONGBLOB, p_dt_WarrantConfirmed DATETIME)
BEGIN
  CALL letters_MailMerge('GTKT_SP_MailMergeEventEntry', p_nv_ObjectID, NULL, p_int_AttendantID, p_dt_EventDateTime,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData, p_int_MergeStageID,
    p_int_NextStageID, p_nv_Desc, p_nv_Status, p_int_EventTypeID, p_int_EventDescID, p_nv_OutputFileType,
    p_int_OrganisationID, p_nv_TecFileName, p_varTecDataFile, p_nv_MessageID, p_dt_CaseHearingDate, p_dt_WarrantConfirmed);
END //

CREATE PROCEDURE GTKT_SP_PermitIssueMailMergeEventEntry(p_nv_ObjectID TEXT, p_int_AttendantID INT,
  p_dt_EventDateTime DATETIME, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50),
  p_vb_StoredData LONGBLOB, p_int_MergeStageID INT, p_int_NextStageID INT, p_nv_Desc VARCHAR(1000),
  p_nv_Status VARCHAR(20), p_int_EventTypeID INT, p_int_EventDescID INT, p_bit_Payment BIT,
  p_nv_OutputFileType VARCHAR(20), p_int_OrganisationID INT, p_nv_TecFileName VARCHAR(500), p_nv_MessageID VARCHAR(100),
  p_nv_LocaleID VARCHAR(20), p_dt_CaseHearingDate VARCHAR(50), p_dt_CaseHearingDateValue DATETIME,
  p_bitCalendarVisible BIT, p_bitTimeVisible BIT, p_varTecDataFile LONGBLOB, p_dt_WarrantConfirmed DATETIME)
BEGIN
  CALL letters_MailMerge('GTKT_SP_PermitIssueMailMergeEventEntry', p_nv_ObjectID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData,
    p_int_MergeStageID, p_int_NextStageID, p_nv_Desc, p_nv_Status, p_int_EventTypeID, p_int_EventDescID,
    p_nv_OutputFileType, p_int_OrganisationID, p_nv_TecFileName, p_varTecDataFile, p_nv_MessageID, p_dt_CaseHearingDate,
    p_dt_WarrantConfirmed);
END //

CREATE PROCEDURE GTKT_SP_PermitMailMergeEventEntry(p_nv_ObjectID TEXT, p_int_AttendantID INT,
  p_dt_EventDateTime DATETIME, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50),
  p_vb_StoredData LONGBLOB, p_int_MergeStageID INT, p_int_NextStageID INT, p_nv_Desc VARCHAR(1000),
  p_nv_Status VARCHAR(20), p_int_EventTypeID INT, p_int_EventDescID INT, p_bit_Payment BIT,
  p_nv_OutputFileType VARCHAR(20), p_int_OrganisationID INT, p_nv_TecFileName VARCHAR(500), p_nv_MessageID VARCHAR(100),
  p_nv_LocaleID VARCHAR(20), p_dt_CaseHearingDate VARCHAR(50), p_dt_CaseHearingDateValue DATETIME,
  p_bitCalendarVisible BIT, p_bitTimeVisible BIT)
BEGIN
  CALL letters_MailMerge('GTKT_SP_PermitMailMergeEventEntry', p_nv_ObjectID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData,
    p_int_MergeStageID, p_int_NextStageID, p_nv_Desc, p_nv_Status, p_int_EventTypeID, p_int_EventDescID,
    p_nv_OutputFileType, p_int_OrganisationID, p_nv_TecFileName, NULL, p_nv_MessageID, p_dt_CaseHearingDate, NULL);
END //

-- Letters out on tickets. Each returns the event id (001: the ticket is not at the stage the caller saw).
CREATE PROCEDURE GTKT_SP_LetterOut(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_int_AssignedTo INT, p_nv_Operation VARCHAR(50),
  p_nv_EventDateTime VARCHAR(50), p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50),
  p_ntxt_LetterContent TEXT, p_vb_StoredData LONGBLOB, p_bit_Address BIT)
BEGIN
  CALL letters_LetterOut('Ticket', COALESCE(NULLIF(p_nv_Operation, ''), 'Letter'), p_int_TicketID, p_int_StageID, NULL,
    p_int_AttendantID, p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo, 'Letter out', NULL,
    NULL, NULL, NULL, p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName,
    p_nv_CorrespondenceAddr1, p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4,
    p_nv_CorrespondenceAddr5, p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle,
    p_nv_SignatoryPhoneNumber, p_bit_Address, p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName,
    p_vb_StoredData);
END //

CREATE PROCEDURE GTKT_SP_NoticeOfAcceptanceLetterOut(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_nv_EventDateTime VARCHAR(50), p_bit_Address BIT,
  p_int_AssignedTo INT, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_vb_StoredData LONGBLOB,
  p_nv_OriginalFileName VARCHAR(50), p_ntxt_LetterContent TEXT)
BEGIN
  CALL letters_LetterOut('Ticket', 'NoticeOfAcceptance', p_int_TicketID, p_int_StageID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo, 'Notice of acceptance letter out', NULL, NULL, NULL, NULL,
    p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

CREATE PROCEDURE GTKT_SP_NoticeOfAcceptanceLetterOutTMA2004(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_nv_EventDateTime VARCHAR(50), p_bit_Address BIT,
  p_int_AssignedTo INT, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_vb_StoredData LONGBLOB,
  p_nv_OriginalFileName VARCHAR(50), p_ntxt_LetterContent TEXT)
BEGIN
  CALL letters_LetterOut('Ticket', 'NoticeOfAcceptanceTMA2004', p_int_TicketID, p_int_StageID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo, 'Notice of acceptance letter out', NULL, NULL, NULL, NULL,
    p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

CREATE PROCEDURE GTKT_SP_NoticeOfAcceptanceLetterOutInformalRepresentation(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_nv_EventDateTime VARCHAR(50), p_bit_Address BIT,
  p_int_AssignedTo INT, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_vb_StoredData LONGBLOB,
  p_nv_OriginalFileName VARCHAR(50), p_ntxt_LetterContent TEXT)
BEGIN
  CALL letters_LetterOut('Ticket', 'NoticeOfAcceptanceInformalRepresentation', p_int_TicketID, p_int_StageID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo, 'Notice of acceptance letter out', NULL, NULL, NULL, NULL,
    p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

CREATE PROCEDURE GTKT_SP_NoticeOfRejectionLetterOut(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_nv_EventDateTime VARCHAR(50), p_bit_Address BIT,
  p_int_AssignedTo INT, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_vb_StoredData LONGBLOB,
  p_nv_OriginalFileName VARCHAR(50), p_ntxt_LetterContent TEXT)
BEGIN
  CALL letters_LetterOut('Ticket', 'NoticeOfRejection', p_int_TicketID, p_int_StageID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo, 'Notice of rejection letter out', NULL, NULL, NULL, NULL,
    p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

CREATE PROCEDURE GTKT_SP_NoticeOfRejectionLetterOutTMA2004(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_nv_EventDateTime VARCHAR(50), p_bit_Address BIT,
  p_int_AssignedTo INT, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_vb_StoredData LONGBLOB,
  p_nv_OriginalFileName VARCHAR(50), p_ntxt_LetterContent TEXT)
BEGIN
  CALL letters_LetterOut('Ticket', 'NoticeOfRejectionTMA2004', p_int_TicketID, p_int_StageID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo, 'Notice of rejection letter out', NULL, NULL, NULL, NULL,
    p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

CREATE PROCEDURE GTKT_SP_NoticeOfrejectionLetterOutInformalRepresentation(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_nv_EventDateTime VARCHAR(50), p_bit_Address BIT,
  p_int_AssignedTo INT, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_vb_StoredData LONGBLOB,
  p_nv_OriginalFileName VARCHAR(50), p_ntxt_LetterContent TEXT)
BEGIN
  CALL letters_LetterOut('Ticket', 'NoticeOfRejectionInformalRepresentation', p_int_TicketID, p_int_StageID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo, 'Notice of rejection letter out', NULL, NULL, NULL, NULL,
    p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

CREATE PROCEDURE GTKT_SP_CancelLetterOutTMA2004(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_nv_EventDateTime VARCHAR(50), p_bit_Address BIT,
  p_int_AssignedTo INT, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_vb_StoredData LONGBLOB,
  p_nv_OriginalFileName VARCHAR(50), p_ntxt_LetterContent TEXT)
BEGIN
  CALL letters_LetterOut('Ticket', 'PCNCancelledTMA2004', p_int_TicketID, p_int_StageID, NULL, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo,
    'Cancellation letter out', NULL, NULL, NULL, NULL,
    p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

-- The statement of truth letter also moves the ticket to the next stage the caller names (100 when not allowed).
CREATE PROCEDURE GTKT_SP_StatementOfTruthLetterOut(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_TicketCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_nv_EventDateTime VARCHAR(50), p_bit_Address BIT,
  p_int_AssignedTo INT, p_int_StoredMIMETYPE INT, p_int_OutPutMIMETYPE INT, p_vb_StoredData LONGBLOB,
  p_nv_OriginalFileName VARCHAR(50), p_ntxt_LetterContent TEXT,
  p_int_EventDescID INT, p_int_EventTypeID INT, p_nv_Status VARCHAR(20), p_nv_DescCol VARCHAR(1000), p_int_NextStageID INT)
BEGIN
  CALL letters_LetterOut('Ticket', 'StatementOfTruth', p_int_TicketID, p_int_StageID, p_int_NextStageID, p_int_AttendantID,
    p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo,
    COALESCE(NULLIF(p_nv_Status, ''), 'Statement of truth letter out'), p_nv_DescCol, p_int_EventTypeID, p_int_EventDescID, NULL,
    p_ntxt_TicketCorrespodenceTextForMerge, p_ntxt_LetterContent, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

-- Letters in: the received document on a ticket or permit. Return the event id (001: not at the stage sent).
CREATE PROCEDURE GTKT_SP_LetterIn(p_intTicketID BIGINT, p_intAttendantID INT, p_dtEventDateTime DATETIME,
  p_intStageID INT, p_strNotes TEXT, p_intReasonID INT, p_intUserAssignedTo INT, p_nv_OriginalFileName VARCHAR(500),
  p_bin_Document LONGBLOB)
BEGIN
  CALL letters_LetterIn('Ticket', p_intTicketID, p_intStageID, p_intAttendantID, p_dtEventDateTime, p_strNotes,
    p_intReasonID, p_intUserAssignedTo, p_nv_OriginalFileName, p_bin_Document);
END //

CREATE PROCEDURE GTKT_SP_PermitLetterIn(p_intPermitID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_Notes TEXT, p_nv_OriginalFileName VARCHAR(500), p_bin_Document LONGBLOB, p_int_ReasonID INT,
  p_int_AssignedTo INT)
BEGIN
  CALL letters_LetterIn('Permit', p_intPermitID, p_int_StageID, p_int_AttendantID, p_dt_EventDateTime, p_ntxt_Notes,
    p_int_ReasonID, p_int_AssignedTo, p_nv_OriginalFileName, p_bin_Document);
END //

-- A letter out on a permit, queued for the permit letters merge. Returns the event id (001: not at the stage sent).
CREATE PROCEDURE GTKT_SP_PermitLetterOut(p_intPermitID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_ntxt_PermitCorrespodenceTextForMerge TEXT,
  p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100), p_nv_CorrespondenceAddr2 VARCHAR(100),
  p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100), p_nv_CorrespondenceAddr5 VARCHAR(100),
  p_nv_CorrespondencePostCode VARCHAR(100), p_nv_SignatoryName VARCHAR(100), p_nv_SignatoryTitle VARCHAR(100),
  p_nv_SignatoryPhoneNumber VARCHAR(100), p_int_ReasonID INT, p_int_AssignedTo INT, p_nv_Operation VARCHAR(50),
  p_nv_EventDateTime VARCHAR(50))
BEGIN
  CALL letters_LetterOut('Permit', COALESCE(NULLIF(p_nv_Operation, ''), 'PermitLetter'), p_intPermitID, p_int_StageID, NULL,
    p_int_AttendantID, p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo, 'Permit letter out', NULL,
    NULL, NULL, NULL, p_ntxt_PermitCorrespodenceTextForMerge, NULL, p_nv_CorrespondenceName, p_nv_CorrespondenceAddr1,
    p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4, p_nv_CorrespondenceAddr5,
    p_nv_CorrespondencePostCode, NULL, p_nv_SignatoryName, p_nv_SignatoryTitle, p_nv_SignatoryPhoneNumber, 0, NULL, NULL,
    NULL, NULL);
END //

-- Word letters on a ticket, and on a permit (whose id comes in @int_TicketID). See letters_WordLetter.
CREATE PROCEDURE GTKT_SP_WordLetterOut(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100),
  p_nv_CorrespondenceAddr2 VARCHAR(100), p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100),
  p_nv_CorrespondenceAddr5 VARCHAR(100), p_nv_CorrespondencePostCode VARCHAR(100), p_int_ReasonID INT,
  p_int_AssignedTo INT, p_intOperationID INT, p_nv_EventDateTime VARCHAR(50), p_int_StoredMIMETYPE INT,
  p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB, p_bit_Address BIT,
  p_nv_StatusType VARCHAR(50), p_nv_DescCol VARCHAR(50), p_bit_Payment BIT, p_int_EventTypeID INT, p_int_EventDescID INT,
  p_int_NextStage INT, p_bit_SaveStage BIT, p_nvOperation VARCHAR(100), p_bitAdjustedCharge BIT,
  p_nv_MessageID VARCHAR(100), p_nvLocaleId VARCHAR(20), p_int_OrganisationID INT, p_nv_CorrespondenceCountry VARCHAR(100))
BEGIN
  CALL letters_WordLetter('Ticket', p_int_TicketID, p_int_StageID, p_int_NextStage, p_bit_SaveStage, p_nvOperation,
    p_bitAdjustedCharge, p_int_AttendantID, p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo,
    p_nv_StatusType, p_nv_DescCol, p_int_EventTypeID, p_int_EventDescID, p_intOperationID, p_nv_CorrespondenceName,
    p_nv_CorrespondenceAddr1, p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4,
    p_nv_CorrespondenceAddr5, p_nv_CorrespondencePostCode, p_nv_CorrespondenceCountry, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

CREATE PROCEDURE GTKT_SP_WordPermitLetterOut(p_int_TicketID BIGINT, p_int_AttendantID INT, p_dt_EventDateTime DATETIME,
  p_int_StageID INT, p_ntxt_EventNotes TEXT, p_nv_CorrespondenceName VARCHAR(100), p_nv_CorrespondenceAddr1 VARCHAR(100),
  p_nv_CorrespondenceAddr2 VARCHAR(100), p_nv_CorrespondenceAddr3 VARCHAR(100), p_nv_CorrespondenceAddr4 VARCHAR(100),
  p_nv_CorrespondenceAddr5 VARCHAR(100), p_nv_CorrespondencePostCode VARCHAR(100), p_int_ReasonID INT,
  p_int_AssignedTo INT, p_intOperationID INT, p_nv_EventDateTime VARCHAR(50), p_int_StoredMIMETYPE INT,
  p_int_OutPutMIMETYPE INT, p_nv_OriginalFileName VARCHAR(50), p_vb_StoredData LONGBLOB, p_bit_Address BIT,
  p_nv_StatusType VARCHAR(50), p_nv_DescCol VARCHAR(50), p_bit_Payment BIT, p_int_EventTypeID INT, p_int_EventDescID INT,
  p_int_NextStage INT, p_bit_SaveStage BIT, p_nvOperation VARCHAR(100), p_bitAdjustedCharge BIT,
  p_nv_MessageID VARCHAR(100), p_nvLocaleId VARCHAR(20), p_int_OrganisationID INT, p_nv_CorrespondenceCountry VARCHAR(100))
BEGIN
  CALL letters_WordLetter('Permit', p_int_TicketID, p_int_StageID, p_int_NextStage, p_bit_SaveStage, p_nvOperation,
    p_bitAdjustedCharge, p_int_AttendantID, p_dt_EventDateTime, p_ntxt_EventNotes, p_int_ReasonID, p_int_AssignedTo,
    p_nv_StatusType, p_nv_DescCol, p_int_EventTypeID, p_int_EventDescID, p_intOperationID, p_nv_CorrespondenceName,
    p_nv_CorrespondenceAddr1, p_nv_CorrespondenceAddr2, p_nv_CorrespondenceAddr3, p_nv_CorrespondenceAddr4,
    p_nv_CorrespondenceAddr5, p_nv_CorrespondencePostCode, p_nv_CorrespondenceCountry, p_bit_Address,
    p_int_StoredMIMETYPE, p_int_OutPutMIMETYPE, p_nv_OriginalFileName, p_vb_StoredData);
END //

-- Automated printing, by operation. AutomatedPrinterConfiguration: 'saveConfiguration' keeps the organisation's
-- printing parameters (XML) and returns 'Saved'; 'getConfiguration' returns them. PrintJobMonitor:
-- 'getPrintJobs' returns the ids of the organisation's mail merge runs waiting to be printed (comma-separated);
-- 'updatePrintJobs' marks the runs listed as printed on the printer named and returns how many it marked.
CREATE PROCEDURE GTKT_SP_AutomatedPrinterConfiguration(p_int_OrganisationID INT, p_xml_AutomatedPrintingParam TEXT,
  p_nv_OperationName VARCHAR(100), p_nvLocaleID VARCHAR(10), p_nv_PrintMonitorIDs VARCHAR(100),
  p_nv_PrinterName VARCHAR(100))
BEGIN
  CASE p_nv_OperationName
    WHEN 'saveConfiguration' THEN
      INSERT INTO tbl_AutomatedPrinterConfiguration (int_OrganisationID, nt_AutomatedPrintingParam, dt_Modified)
      VALUES (p_int_OrganisationID, p_xml_AutomatedPrintingParam, NOW())
      ON DUPLICATE KEY UPDATE nt_AutomatedPrintingParam = p_xml_AutomatedPrintingParam, dt_Modified = NOW();
      SELECT 'Saved';
    WHEN 'getConfiguration' THEN
      SELECT nt_AutomatedPrintingParam FROM tbl_AutomatedPrinterConfiguration WHERE int_OrganisationID = p_int_OrganisationID;
    WHEN 'getPrintJobs' THEN
      SELECT COALESCE(GROUP_CONCAT(int_MailMergeRunID ORDER BY int_MailMergeRunID), '') FROM tbl_MailMergeRun
      WHERE int_OrganisationID = p_int_OrganisationID AND nv_PrintStatus = 'Pending';
    WHEN 'updatePrintJobs' THEN
      CALL letters_SplitIds(p_nv_PrintMonitorIDs);
      UPDATE tbl_MailMergeRun r JOIN tmp_letters_ids i ON i.id = r.int_MailMergeRunID
        SET r.nv_PrintStatus = 'Printed', r.nv_PrinterName = p_nv_PrinterName, r.dt_Printed = NOW()
      WHERE r.int_OrganisationID = p_int_OrganisationID AND r.nv_PrintStatus = 'Pending';
      SELECT CAST(ROW_COUNT() AS CHAR);
    ELSE
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Unknown automated printing operation';
  END CASE;
END //

DELIMITER ;
