-- Sync objects of the central database (LanvalorQC), kept by the sync server stand-in (stubs/SyncServer): the
-- devices, their shared AES keys, the table list of a light and a full sync, and the synced tables. SyncAnchor of a
-- synced table is the server's change counter (SYNC_ChangeSeq), set on every insert/update; SourceClientID is the
-- device that wrote the row last, so its own rows are not sent back to it. The anchor triggers are the same as the
-- mobile database's (LanvalorQC_Mobile/013_Sync), which also loads this folder.
CREATE SEQUENCE IF NOT EXISTS SYNC_ChangeSeq;

CREATE TABLE IF NOT EXISTS SYNC_Client (
  ClientID INT AUTO_INCREMENT PRIMARY KEY,
  ClientGUID CHAR(36) NOT NULL UNIQUE,
  MachineName VARCHAR(100) NULL,
  ClientType INT NULL,
  UserID INT NULL,
  ClientVersion VARCHAR(50) NULL,
  Enabled BOOLEAN NOT NULL DEFAULT 1,
  LastSync DATETIME(3) NULL,
  LastFullSync DATETIME(3) NULL
);

CREATE TABLE IF NOT EXISTS SYNC_ServerKey (
  KeyHash CHAR(64) NOT NULL PRIMARY KEY,    -- SHA2 of the device's public key
  ClientPublicKey LONGTEXT NOT NULL,
  UserID INT NOT NULL,
  SharedAesKey VARCHAR(200) NOT NULL,
  SharedAesIv VARCHAR(200) NOT NULL,
  Created DATETIME(3) NOT NULL DEFAULT NOW(3)
);

-- Direction U: the device sends (SelectSP local, ImportSP here); D: the device receives (SelectSP here, ImportSP
-- local). LightSync 0: only in a full sync.
CREATE TABLE IF NOT EXISTS SYNC_Table (
  TableName VARCHAR(100) NOT NULL,
  Direction CHAR(1) NOT NULL,
  SelectSP VARCHAR(100) NOT NULL,
  ImportSP VARCHAR(100) NOT NULL,
  LightSync BOOLEAN NOT NULL DEFAULT 1,
  HasImages BOOLEAN NOT NULL DEFAULT 0,
  BatchSize INT NOT NULL DEFAULT 500,
  SortOrder INT NOT NULL DEFAULT 0,
  PRIMARY KEY (TableName, Direction)
);

CREATE TABLE IF NOT EXISTS QMS_Attachment (
  AttachmentID INT AUTO_INCREMENT PRIMARY KEY,
  GUID CHAR(36) NOT NULL UNIQUE,
  ParentGUID CHAR(36) NULL,
  FileName VARCHAR(260) NULL,
  Description VARCHAR(500) NULL,
  Attachment LONGBLOB NULL,
  Archived BOOLEAN NOT NULL DEFAULT 0,
  Updated DATETIME(3) NOT NULL DEFAULT NOW(3),
  SyncAnchor BIGINT NOT NULL DEFAULT 0,
  SourceClientID INT NULL                   -- central: the device that wrote the row last
);

CREATE TABLE IF NOT EXISTS SYNC_Subscription (
  SubscriptionID INT AUTO_INCREMENT PRIMARY KEY,
  GUID CHAR(36) NOT NULL,
  UserID INT NULL,
  AssessmentTypeID INT NULL,
  StockCodeGroup VARCHAR(100) NULL,
  Updated DATETIME(3) NOT NULL DEFAULT NOW(3),
  SyncAnchor BIGINT NOT NULL DEFAULT 0
);

-- The spec reports (PDF) of assessments, offered to the devices for offline use. QMS_Attachment, SYNC_Subscription and
-- SYNC_OfflineSpec are laid out as in the mobile database (each database loads both folders).
CREATE TABLE IF NOT EXISTS SYNC_OfflineSpec (
  AssessmentGUID CHAR(36) NOT NULL PRIMARY KEY,
  AssessmentID INT NULL,
  BusinessGroup VARCHAR(100) NULL,
  SpecReport LONGBLOB NULL,                 -- central: the spec report (PDF)
  SpecReportFile VARCHAR(500) NULL,         -- device: where the downloaded PDF is
  Status INT NOT NULL DEFAULT 2,            -- device: SystemGlobals.eRecordStatus, 2 Download, 3 Modified, 1 on disk
  LastUpdate DATETIME(3) NULL,              -- the spec's last change (device: when downloaded)
  Updated DATETIME(3) NOT NULL DEFAULT NOW(3),
  SyncAnchor BIGINT NOT NULL DEFAULT 0
);

-- Maintenance commands for one device, signed with the server's DSA key (SecurityTag); Result comes back.
CREATE TABLE IF NOT EXISTS SYNC_MobileCommand (
  MobileCommandId INT AUTO_INCREMENT PRIMARY KEY,
  ClientID INT NOT NULL,
  Command LONGTEXT NOT NULL,
  SecurityTag VARCHAR(200) NOT NULL,
  Timeout INT NOT NULL DEFAULT 30,
  Result LONGTEXT NULL,
  Completed DATETIME(3) NULL,
  SyncAnchor BIGINT NOT NULL DEFAULT 0
);

DELIMITER //
CREATE OR REPLACE TRIGGER QMS_Attachment_SyncInsert BEFORE INSERT ON QMS_Attachment FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER QMS_Attachment_SyncUpdate BEFORE UPDATE ON QMS_Attachment FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER SYNC_Subscription_SyncInsert BEFORE INSERT ON SYNC_Subscription FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER SYNC_Subscription_SyncUpdate BEFORE UPDATE ON SYNC_Subscription FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER SYNC_OfflineSpec_SyncInsert BEFORE INSERT ON SYNC_OfflineSpec FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER SYNC_OfflineSpec_SyncUpdate BEFORE UPDATE ON SYNC_OfflineSpec FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER SYNC_MobileCommand_SyncInsert BEFORE INSERT ON SYNC_MobileCommand FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
DELIMITER ;

INSERT INTO SYNC_Table (TableName, Direction, SelectSP, ImportSP, LightSync, HasImages, SortOrder) VALUES
  ('QMS_Attachment', 'U', 'SYNC_Export_Attachment', 'SYNC_Server_Import_Attachment', 1, 1, 1),
  ('QMS_Attachment', 'D', 'SYNC_Select_Attachment', 'SYNC_Import_Attachment', 1, 1, 1),
  ('SYNC_Subscription', 'D', 'SYNC_Select_Subscription', 'SYNC_Import_Subscription', 0, 0, 2),
  ('SYNC_OfflineSpec', 'D', 'SYNC_Select_OfflineSpec', 'SYNC_Import_OfflineSpec', 0, 0, 3),
  ('SYNC_MobileCommand', 'D', 'SYNC_Select_MobileCommand', 'SYNC_MobileCommand_Result', 1, 0, 9);
