-- Users, groups, login and passwords.
USE torriza_council;
DELIMITER //

-- Adds a user; returns the new attendant id.
CREATE PROCEDURE GTKT_SP_InsertAttendant(p_nvOrganizationID VARCHAR(400), p_intGroupID INT, p_nvAttendantName VARCHAR(200),
  p_nvAttendantAddress VARCHAR(400), p_nvLoginPrintID VARCHAR(100), p_nvPhoneNumberForDocuments VARCHAR(100),
  p_nvEmailAddress VARCHAR(200), p_nvPasswordHash VARCHAR(200), p_nvSecurityMechanism VARCHAR(100),
  p_intLoggedAttendantID INT, p_bitAttendantIsActiveOnStreet BIT, p_bitAttendantIsActive BIT, p_nvLocaleID VARCHAR(10),
  p_bitAdmin BIT, p_nvLocalizationNames TEXT)
BEGIN
  INSERT INTO tbl_Attendant (nv_OrganisationIDs, int_GroupID, nv_AttendantName, nv_AttendantAddress, nv_LoginPrintID,
    nv_PhoneNumberForDocuments, nv_EmailAddress, nv_PasswordHash, nv_SecurityMechanism, bit_ActiveOnStreet, bit_Active,
    bit_Admin, nv_LocaleID, nv_LocalizationNames, int_ModifiedBy)
  VALUES (p_nvOrganizationID, p_intGroupID, p_nvAttendantName, p_nvAttendantAddress, p_nvLoginPrintID,
    p_nvPhoneNumberForDocuments, p_nvEmailAddress, p_nvPasswordHash, p_nvSecurityMechanism,
    COALESCE(p_bitAttendantIsActiveOnStreet, 0), COALESCE(p_bitAttendantIsActive, 1), COALESCE(p_bitAdmin, 0),
    p_nvLocaleID, p_nvLocalizationNames, p_intLoggedAttendantID);
  SELECT CAST(LAST_INSERT_ID() AS CHAR);
END //

-- Changes a user; returns the attendant id.
CREATE PROCEDURE GTKT_SP_UpdateAttendant(p_nvOrganizationID VARCHAR(400), p_intGroupID INT, p_nvAttendantName VARCHAR(200),
  p_nvAttendantAddress VARCHAR(400), p_nvLoginPrintID VARCHAR(100), p_nvPhoneNumberForDocuments VARCHAR(100),
  p_nvEmailAddress VARCHAR(200), p_nvPasswordHash VARCHAR(200), p_nvSecurityMechanism VARCHAR(100),
  p_intLoggedAttendantID INT, p_bitAttendantIsActiveOnStreet BIT, p_bitAttendantIsActive BIT, p_nvLocaleID VARCHAR(10),
  p_bitAdmin BIT, p_intAttendantID INT, p_nvLocalizationNames TEXT)
BEGIN
  UPDATE tbl_Attendant SET nv_OrganisationIDs = p_nvOrganizationID, int_GroupID = p_intGroupID,
    nv_AttendantName = p_nvAttendantName, nv_AttendantAddress = p_nvAttendantAddress, nv_LoginPrintID = p_nvLoginPrintID,
    nv_PhoneNumberForDocuments = p_nvPhoneNumberForDocuments, nv_EmailAddress = p_nvEmailAddress,
    nv_PasswordHash = COALESCE(NULLIF(p_nvPasswordHash, ''), nv_PasswordHash), nv_SecurityMechanism = p_nvSecurityMechanism,
    bit_ActiveOnStreet = COALESCE(p_bitAttendantIsActiveOnStreet, 0), bit_Active = COALESCE(p_bitAttendantIsActive, 1),
    bit_Admin = COALESCE(p_bitAdmin, 0), nv_LocaleID = p_nvLocaleID, nv_LocalizationNames = p_nvLocalizationNames,
    int_ModifiedBy = p_intLoggedAttendantID
  WHERE int_AttendantID = p_intAttendantID;
  SELECT CAST(p_intAttendantID AS CHAR);
END //

-- A user's own profile; returns the attendant id.
CREATE PROCEDURE GTKT_SP_InsertUserProfile(p_intAttendantID VARCHAR(20), p_nvAttendantName VARCHAR(200),
  p_nvPhoneNumberForDocuments VARCHAR(100), p_nvEmailAddress VARCHAR(200), p_nvPasswordHash VARCHAR(200),
  p_nvLocaleID VARCHAR(10), p_nvLoginPrintID VARCHAR(100), p_nvLocalizationNames TEXT)
BEGIN
  UPDATE tbl_Attendant SET nv_AttendantName = p_nvAttendantName, nv_PhoneNumberForDocuments = p_nvPhoneNumberForDocuments,
    nv_EmailAddress = p_nvEmailAddress, nv_PasswordHash = COALESCE(NULLIF(p_nvPasswordHash, ''), nv_PasswordHash),
    nv_LocaleID = p_nvLocaleID, nv_LoginPrintID = p_nvLoginPrintID, nv_LocalizationNames = p_nvLocalizationNames
  WHERE int_AttendantID = p_intAttendantID;
  SELECT p_intAttendantID;
END //

-- 001: a group of that name exists already. Returns the new group id.
CREATE PROCEDURE GTKT_SP_InsertNewGroup(p_ntxtGroupName VARCHAR(2000), p_intPasswordPolicy INT, p_strBitEnableValues BIT,
  p_dtEventDateTime DATETIME, p_ntxtstrOperation TEXT, p_ntxtstrMenu TEXT, p_nvLocaleID VARCHAR(10),
  p_intLoggedAttendantID INT, p_nvLocalizationNames TEXT)
BEGIN
  IF EXISTS (SELECT 1 FROM tbl_Group WHERE nv_GroupName = p_ntxtGroupName) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  INSERT INTO tbl_Group (nv_GroupName, int_PasswordPolicy, bit_EnableValues, nt_Operations, nt_Menus, nv_LocalizationNames,
    dt_Modified, int_ModifiedBy)
  VALUES (p_ntxtGroupName, p_intPasswordPolicy, p_strBitEnableValues, p_ntxtstrOperation, p_ntxtstrMenu,
    p_nvLocalizationNames, p_dtEventDateTime, p_intLoggedAttendantID);
  SELECT CAST(LAST_INSERT_ID() AS CHAR);
END //

-- 001: no such group, or another group has that name. Returns the group id.
CREATE PROCEDURE GTKT_SP_EditGroup(p_ntxtGroupName VARCHAR(4000), p_intPasswordPolicy INT, p_strBitEnableValues BIT,
  p_dtEventDateTime DATETIME, p_ntxtstrOperation TEXT, p_ntxtstrMenu TEXT, p_nvLocaleID VARCHAR(10), p_intGroupID INT,
  p_intLoggedAttendantID INT, p_nvLocalizationNames TEXT)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM tbl_Group WHERE int_GroupID = p_intGroupID)
     OR EXISTS (SELECT 1 FROM tbl_Group WHERE nv_GroupName = p_ntxtGroupName AND int_GroupID <> p_intGroupID) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = '001';
  END IF;
  UPDATE tbl_Group SET nv_GroupName = p_ntxtGroupName, int_PasswordPolicy = p_intPasswordPolicy,
    bit_EnableValues = p_strBitEnableValues, nt_Operations = p_ntxtstrOperation, nt_Menus = p_ntxtstrMenu,
    nv_LocalizationNames = p_nvLocalizationNames, dt_Modified = p_dtEventDateTime, int_ModifiedBy = p_intLoggedAttendantID
  WHERE int_GroupID = p_intGroupID;
  SELECT CAST(p_intGroupID AS CHAR);
END //

CREATE PROCEDURE GTKT_SP_UpdatePassword(p_nv_PasswordHash VARCHAR(100), p_int_AttendantID INT, p_nvLocaleID VARCHAR(10),
  p_dtPasswordChanged DATETIME, p_isForgetPassword BIT)
BEGIN
  UPDATE tbl_Attendant SET nv_PasswordHash = p_nv_PasswordHash, dt_PasswordChanged = COALESCE(p_dtPasswordChanged, NOW()),
    bit_ForgetPassword = COALESCE(p_isForgetPassword, 0)
  WHERE int_AttendantID = p_int_AttendantID;
END //

-- Marks a login event as successful.
CREATE PROCEDURE GTKT_SP_LoginSuccessed(p_intEventId INT)
BEGIN
  UPDATE tbl_Event SET bit_Success = 1 WHERE int_EventID = p_intEventId;
END //

DELIMITER ;
