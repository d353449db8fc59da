-- Procedures the sync engines (007), Sync Config (006), DB Modify (009) and 029 call on the mobile database.
DELIMITER //
CREATE OR REPLACE PROCEDURE SYNC_Anchor_List()
BEGIN
  SELECT a.TableName, a.LastReceived FROM SYNC_Anchor a;
END//
CREATE OR REPLACE PROCEDURE SYNC_Anchor_GetLastReceived(TableName VARCHAR(100))
BEGIN
  SELECT a.LastReceived FROM SYNC_Anchor a WHERE a.TableName = TableName;
END//
CREATE OR REPLACE PROCEDURE SYNC_Anchor_SetLastReceived(TableName VARCHAR(100), LastReceived BIGINT)
BEGIN
  INSERT INTO SYNC_Anchor (TableName, LastReceived) VALUES (TableName, LastReceived)
    ON DUPLICATE KEY UPDATE LastReceived = VALUES(LastReceived);
END//
CREATE OR REPLACE PROCEDURE SYNC_Anchor_GetLastSent(TableName VARCHAR(100))
BEGIN
  SELECT a.LastSent FROM SYNC_Anchor a WHERE a.TableName = TableName;
END//
CREATE OR REPLACE PROCEDURE SYNC_Anchor_SetLastSent(TableName VARCHAR(100), LastSent BIGINT)
BEGIN
  INSERT INTO SYNC_Anchor (TableName, LastSent) VALUES (TableName, LastSent)
    ON DUPLICATE KEY UPDATE LastSent = VALUES(LastSent);
END//
-- The client id the server hands out, where 011 SystemGlobals.SyncEnabled reads it (one row: this device).
CREATE OR REPLACE PROCEDURE SYNC_ClientGuid_Save(ClientID INT, ClientGuid CHAR(36))
BEGIN
  DELETE FROM SYNC_ClientGuid;
  INSERT INTO SYNC_ClientGuid (ClientID, ClientGuid) VALUES (ClientID, ClientGuid);
END//

-- The AES key of the key exchange, by this client's public key. 011 names the key ClientPublicKeyBase64, 029
-- ClientPublicKey; each fills the parameter it names.
CREATE OR REPLACE PROCEDURE SYNC_Client_SetAesKey(ClientPublicKeyBase64 LONGTEXT, SharedAesKey VARCHAR(200), SharedAesIv VARCHAR(200))
BEGIN
  INSERT INTO SYNC_ClientKey (KeyHash, ClientPublicKey, SharedAesKey, SharedAesIv)
    VALUES (SHA2(ClientPublicKeyBase64, 256), ClientPublicKeyBase64, SharedAesKey, SharedAesIv)
    ON DUPLICATE KEY UPDATE SharedAesKey = VALUES(SharedAesKey), SharedAesIv = VALUES(SharedAesIv), Updated = NOW(3);
END//
CREATE OR REPLACE PROCEDURE SYNC_Client_GetAesKey(ClientPublicKeyBase64 LONGTEXT, ClientPublicKey LONGTEXT)
BEGIN
  SELECT k.SharedAesKey, k.SharedAesIv FROM SYNC_ClientKey k
   WHERE k.KeyHash = SHA2(COALESCE(ClientPublicKeyBase64, ClientPublicKey), 256);
END//

-- Attachments: export of local changes, import of the server's rows (the newer Updated wins), the image.
CREATE OR REPLACE PROCEDURE SYNC_Export_Attachment(LastSent BIGINT)
BEGIN
  SELECT a.GUID, a.ParentGUID, a.FileName, a.Description, a.Archived, a.Updated, a.SyncAnchor
    FROM QMS_Attachment a WHERE a.SyncAnchor > LastSent ORDER BY a.SyncAnchor;
END//
CREATE OR REPLACE PROCEDURE SYNC_Export_Image(TableName VARCHAR(100), GUID CHAR(36))
BEGIN
  IF TableName = 'QMS_Attachment' THEN
    SELECT a.Attachment FROM QMS_Attachment a WHERE a.GUID = GUID;
  END IF;
END//
CREATE OR REPLACE PROCEDURE SYNC_Import_Attachment(GUID CHAR(36), ParentGUID CHAR(36), FileName VARCHAR(260), Description VARCHAR(500),
  Archived BOOLEAN, Updated DATETIME(3), SyncAnchor BIGINT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  DECLARE localUpdated DATETIME(3);
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor, @sync_import = 1;
  SELECT a.Updated INTO localUpdated FROM QMS_Attachment a WHERE a.GUID = GUID;
  IF localUpdated IS NULL AND NOT EXISTS (SELECT 1 FROM QMS_Attachment a WHERE a.GUID = GUID) THEN
    INSERT INTO QMS_Attachment (GUID, ParentGUID, FileName, Description, Archived, Updated, SyncAnchor)
      VALUES (GUID, ParentGUID, FileName, Description, COALESCE(Archived, 0), COALESCE(Updated, NOW(3)), 0);
    SET InsertCount = 1;
  ELSEIF Updated >= localUpdated THEN
    UPDATE QMS_Attachment a SET a.ParentGUID = ParentGUID, a.FileName = FileName, a.Description = Description,
           a.Archived = COALESCE(Archived, 0), a.Updated = Updated, a.SyncAnchor = 0 WHERE a.GUID = GUID;
    SET UpdateCount = 1;
  END IF;
  SET @sync_import = NULL;
END//
CREATE OR REPLACE PROCEDURE SYNC_Import_Image(ImageStream LONGBLOB, TableName VARCHAR(100), GUID CHAR(36), OUT UpdateCount INT)
BEGIN
  SET UpdateCount = 0, @sync_import = 1;
  IF TableName = 'QMS_Attachment' THEN
    UPDATE QMS_Attachment a SET a.Attachment = ImageStream WHERE a.GUID = GUID;
    SET UpdateCount = ROW_COUNT();
  END IF;
  SET @sync_import = NULL;
END//
-- Attachments older than 24 hours leave the device (their rows stay, marked archived).
CREATE OR REPLACE PROCEDURE SYNC_ArchiveAttachments()
BEGIN
  SET @sync_import = 1;
  UPDATE QMS_Attachment a SET a.Attachment = NULL, a.Archived = 1 WHERE a.Updated < NOW(3) - INTERVAL 1 DAY AND a.Archived = 0;
  SET @sync_import = NULL;
END//

-- Subscriptions (what this device receives), downloaded in a full sync.
CREATE OR REPLACE PROCEDURE SYNC_Import_Subscription(SubscriptionID INT, GUID CHAR(36), UserID INT, AssessmentTypeID INT,
  StockCodeGroup VARCHAR(100), Updated DATETIME(3), SyncAnchor BIGINT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor;
  IF EXISTS (SELECT 1 FROM SYNC_Subscription s WHERE s.SubscriptionID = SubscriptionID) THEN
    UPDATE SYNC_Subscription s SET s.GUID = GUID, s.UserID = UserID, s.AssessmentTypeID = AssessmentTypeID,
           s.StockCodeGroup = StockCodeGroup, s.Updated = Updated WHERE s.SubscriptionID = SubscriptionID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO SYNC_Subscription (SubscriptionID, GUID, UserID, AssessmentTypeID, StockCodeGroup, Updated) VALUES (SubscriptionID, GUID, UserID, AssessmentTypeID, StockCodeGroup, Updated);
    SET InsertCount = 1;
  END IF;
END//
CREATE OR REPLACE PROCEDURE SYNC_Subscription_List()
BEGIN
  SELECT s.SubscriptionID, s.GUID, s.UserID, s.AssessmentTypeID, s.StockCodeGroup, s.Updated FROM SYNC_Subscription s;
END//

DELIMITER ;
