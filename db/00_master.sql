-- The master database: which council database each council (the AppName setting) uses.
CREATE DATABASE torriza_master;
USE torriza_master;
CREATE TABLE tbl_CouncilConfigurations (
  int_CouncilConfigurationID INT AUTO_INCREMENT PRIMARY KEY,
  nv_CouncilName VARCHAR(100) NOT NULL,
  nv_DBName VARCHAR(100) NOT NULL,
  Is_Active BIT NOT NULL DEFAULT 1
);
INSERT INTO tbl_CouncilConfigurations (nv_CouncilName, nv_DBName, Is_Active) VALUES ('TestCouncil', 'torriza_council', 1);
CREATE DATABASE torriza_council;
