-- Sync objects of the mobile database (LanvalorQC_Mobile): the anchors, the shared AES key of the key exchange,
-- the offline spec list and the synced attachments. Anchors: SyncAnchor of a synced table is a change counter
-- (SYNC_ChangeSeq) set on every local insert/update; rows written by a sync import (@sync_import set) keep 0, so
-- they are not sent back. The central folder (LanvalorQC, linked here) loads in this database too: the tables both
-- folders have are laid out alike, the triggers of the same names are the same, and no procedure name is shared.
CREATE SEQUENCE IF NOT EXISTS SYNC_ChangeSeq;

CREATE TABLE IF NOT EXISTS SYNC_Anchor (
  TableName VARCHAR(100) NOT NULL PRIMARY KEY,
  LastReceived BIGINT NOT NULL DEFAULT 0,   -- highest server anchor imported
  LastSent BIGINT NOT NULL DEFAULT 0        -- highest local SyncAnchor the server accepted
);

CREATE TABLE IF NOT EXISTS SYNC_ClientKey (
  KeyHash CHAR(64) NOT NULL PRIMARY KEY,    -- SHA2 of ClientPublicKey
  ClientPublicKey LONGTEXT NOT NULL,
  SharedAesKey VARCHAR(200) NULL,
  SharedAesIv VARCHAR(200) NULL,
  Updated DATETIME(3) NOT NULL DEFAULT NOW(3)
);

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

CREATE TABLE IF NOT EXISTS SYNC_OfflineSpecStockCode (
  StockCodeLevel INT NOT NULL,
  StockCodeGroup VARCHAR(100) NOT NULL,
  StockCodeID INT NULL,
  Selected BOOLEAN NOT NULL DEFAULT 1,
  PRIMARY KEY (StockCodeLevel, StockCodeGroup)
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

DELIMITER //
CREATE OR REPLACE TRIGGER QMS_Attachment_SyncInsert BEFORE INSERT ON QMS_Attachment FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER QMS_Attachment_SyncUpdate BEFORE UPDATE ON QMS_Attachment FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
DELIMITER ;
