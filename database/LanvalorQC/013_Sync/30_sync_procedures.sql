-- Procedures the sync server stand-in (stubs/SyncServer) runs on the central database (SYNC_Server_* where the
-- device has its own procedure of that name).
DELIMITER //
CREATE OR REPLACE PROCEDURE SYNC_Server_SetAesKey(ClientPublicKey LONGTEXT, UserID INT, SharedAesKey VARCHAR(200), SharedAesIv VARCHAR(200))
BEGIN
  INSERT INTO SYNC_ServerKey (KeyHash, ClientPublicKey, UserID, SharedAesKey, SharedAesIv)
    VALUES (SHA2(ClientPublicKey, 256), ClientPublicKey, UserID, SharedAesKey, SharedAesIv)
    ON DUPLICATE KEY UPDATE UserID = VALUES(UserID), SharedAesKey = VALUES(SharedAesKey), SharedAesIv = VALUES(SharedAesIv), Created = NOW(3);
END//
CREATE OR REPLACE PROCEDURE SYNC_Server_GetAesKey(ClientPublicKey LONGTEXT)
BEGIN
  SELECT k.UserID, k.SharedAesKey, k.SharedAesIv FROM SYNC_ServerKey k WHERE k.KeyHash = SHA2(ClientPublicKey, 256);
END//

CREATE OR REPLACE PROCEDURE SYNC_Client_GetId(ClientGUID CHAR(36), MachineName VARCHAR(100))
BEGIN
  INSERT IGNORE INTO SYNC_Client (ClientGUID, MachineName) VALUES (ClientGUID, MachineName);
  SELECT c.ClientID FROM SYNC_Client c WHERE c.ClientGUID = ClientGUID;
END//
-- The device's id for its GUID (registered on first sight); 0 when the device is disabled or claims another id.
CREATE OR REPLACE PROCEDURE SYNC_Client_Validate(ClientGUID CHAR(36), MachineName VARCHAR(100), ClientType INT, ClientID INT, UserID INT, ClientVersion VARCHAR(50))
BEGIN
  INSERT IGNORE INTO SYNC_Client (ClientGUID, MachineName) VALUES (ClientGUID, MachineName);
  UPDATE SYNC_Client c SET c.MachineName = MachineName, c.ClientType = ClientType, c.UserID = NULLIF(UserID, 0),
         c.ClientVersion = COALESCE(ClientVersion, c.ClientVersion) WHERE c.ClientGUID = ClientGUID;
  SELECT CASE WHEN c.Enabled = 1 AND (COALESCE(ClientID, 0) = 0 OR ClientID = c.ClientID) THEN c.ClientID ELSE 0 END AS ClientID
    FROM SYNC_Client c WHERE c.ClientGUID = ClientGUID;
END//
CREATE OR REPLACE PROCEDURE SYNC_Client_SyncComplete(ClientID INT, SyncMode INT)
BEGIN
  UPDATE SYNC_Client c SET c.LastSync = NOW(3), c.LastFullSync = IF(SyncMode = 1, NOW(3), c.LastFullSync) WHERE c.ClientID = ClientID;
END//

-- The tables of a sync: a light sync (0) takes the LightSync ones, a full sync (1) all.
CREATE OR REPLACE PROCEDURE SYNC_Table_List(Direction CHAR(1), SyncMode INT)
BEGIN
  SELECT t.TableName, t.SelectSP, t.ImportSP, t.HasImages, t.BatchSize FROM SYNC_Table t
   WHERE t.Direction = Direction AND (SyncMode = 1 OR t.LightSync = 1) ORDER BY t.SortOrder;
END//

-- Rows after the device's anchor, oldest change first, without the device's own writes.
CREATE OR REPLACE PROCEDURE SYNC_Select_Attachment(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT a.GUID, a.ParentGUID, a.FileName, a.Description, a.Archived, a.Updated, a.SyncAnchor FROM QMS_Attachment a
   WHERE a.SyncAnchor > LastReceived AND COALESCE(a.SourceClientID, 0) <> ClientID ORDER BY a.SyncAnchor LIMIT BatchSize;
END//
-- A device's row: kept when it is at least as new as the stored one (the newer Updated wins).
CREATE OR REPLACE PROCEDURE SYNC_Server_Import_Attachment(GUID CHAR(36), ParentGUID CHAR(36), FileName VARCHAR(260), Description VARCHAR(500),
  Archived BOOLEAN, Updated DATETIME(3), ClientID INT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0;
  IF NOT EXISTS (SELECT 1 FROM QMS_Attachment a WHERE a.GUID = GUID) THEN
    INSERT INTO QMS_Attachment (GUID, ParentGUID, FileName, Description, Archived, Updated, SourceClientID)
      VALUES (GUID, ParentGUID, FileName, Description, COALESCE(Archived, 0), COALESCE(Updated, NOW(3)), ClientID);
    SET InsertCount = 1;
  ELSE
    UPDATE QMS_Attachment a SET a.ParentGUID = ParentGUID, a.FileName = FileName, a.Description = Description,
           a.Archived = COALESCE(Archived, 0), a.Updated = Updated, a.SourceClientID = ClientID
     WHERE a.GUID = GUID AND Updated >= a.Updated;
    SET UpdateCount = ROW_COUNT();
  END IF;
  SELECT a.SyncAnchor INTO ReceivedAnchor FROM QMS_Attachment a WHERE a.GUID = GUID;
END//
CREATE OR REPLACE PROCEDURE SYNC_Image_Get(TableName VARCHAR(100), GUID CHAR(36))
BEGIN
  IF TableName = 'QMS_Attachment' THEN
    SELECT a.Attachment FROM QMS_Attachment a WHERE a.GUID = GUID;
  END IF;
END//
CREATE OR REPLACE PROCEDURE SYNC_Server_Import_Image(ImageStream LONGBLOB, TableName VARCHAR(100), GUID CHAR(36), FileName VARCHAR(260), OUT UpdateCount INT)
BEGIN
  SET UpdateCount = 0;
  IF TableName = 'QMS_Attachment' THEN
    UPDATE QMS_Attachment a SET a.Attachment = ImageStream, a.FileName = COALESCE(NULLIF(FileName, ''), a.FileName) WHERE a.GUID = GUID;
    SET UpdateCount = ROW_COUNT();
  END IF;
END//

-- The subscriptions of the device's user.
CREATE OR REPLACE PROCEDURE SYNC_Select_Subscription(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT s.SubscriptionID, s.GUID, s.UserID, s.AssessmentTypeID, s.StockCodeGroup, s.Updated, s.SyncAnchor
    FROM SYNC_Subscription s JOIN SYNC_Client c ON c.ClientID = ClientID
   WHERE s.SyncAnchor > LastReceived AND (s.UserID IS NULL OR s.UserID = c.UserID) ORDER BY s.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_Select_OfflineSpec(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT o.AssessmentGUID, o.AssessmentID, o.BusinessGroup, o.LastUpdate, o.SyncAnchor FROM SYNC_OfflineSpec o
   WHERE o.SyncAnchor > LastReceived ORDER BY o.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_Spec_Get(AssessmentGUID CHAR(36))
BEGIN
  SELECT o.SpecReport, o.LastUpdate FROM SYNC_OfflineSpec o WHERE o.AssessmentGUID = AssessmentGUID;
END//

CREATE OR REPLACE PROCEDURE SYNC_Select_MobileCommand(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT m.MobileCommandId, m.Command, m.SecurityTag, m.Timeout, m.SyncAnchor FROM SYNC_MobileCommand m
   WHERE m.ClientID = ClientID AND m.Completed IS NULL AND m.SyncAnchor > LastReceived ORDER BY m.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_MobileCommand_Result(MobileCommandId INT, Result LONGTEXT, ClientID INT,
  OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  UPDATE SYNC_MobileCommand m SET m.Result = Result, m.Completed = NOW(3) WHERE m.MobileCommandId = MobileCommandId AND m.ClientID = ClientID;
  SET InsertCount = 0, UpdateCount = ROW_COUNT(), ReceivedAnchor = 0;
END//
DELIMITER ;
