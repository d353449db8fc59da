-- Offline specs on the device: the stock codes whose specs are kept offline (011 frmSyncStockCodeSpecs through
-- clsOfflineSpec: by business group (level 0), stock code sub-group (1) or stock code (2)), their specs' status, and
-- the spec list Sync Config (006 frmDownloadSpecs) downloads, packages and DB Modify (009) imports.
-- Status of a spec row is SystemGlobals.eRecordStatus as 006 and 011 read it: 2 Download (new), 20 Modified (changed on
-- the server), 30 Exported (the PDF is on the device; the status grid shows it green).
-- This file replaces SYNC_Import_OfflineSpec, SYNC_OfflineSpec_DownloadList, SYNC_OfflineSpec_FileDownloaded,
-- SYNC_OfflineSpecStockCode_Save and SYNC_OfflineSpecStockCode_Status of 30_sync_procedures.sql (loaded before it).

-- The stock code groups the offline spec choice is made by.
ALTER TABLE tblStockCode ADD COLUMN IF NOT EXISTS BusinessGroup VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS StockCodeSubGroup VARCHAR(100) NULL;

-- A choice has its own id (the screen marks new choices -1, cleared ones -2); a stock code (level 2) has no group.
ALTER TABLE SYNC_OfflineSpecStockCode DROP PRIMARY KEY, MODIFY StockCodeGroup VARCHAR(100) NULL,
  ADD COLUMN OfflineSpecStockCodeID INT AUTO_INCREMENT PRIMARY KEY FIRST;

UPDATE tblStockCode SET BusinessGroup = 'Fruit', StockCodeSubGroup = 'Avocados' WHERE StockCodeID = 1;
UPDATE tblStockCode SET BusinessGroup = 'Vegetables', StockCodeSubGroup = 'Beans' WHERE StockCodeID = 2;

DELIMITER //
-- The stock codes at the level asked for, ordered by business group and sub-group (the screen's tree groups them so),
-- with the id of the choice holding them at that level (NULL when not chosen).
CREATE OR REPLACE PROCEDURE SYNC_OfflineSpecStockCode_AdminList(StockCodeLevel INT)
BEGIN
  IF StockCodeLevel = 0 THEN
    SELECT g.BusinessGroup, s.OfflineSpecStockCodeID
      FROM (SELECT DISTINCT c.BusinessGroup FROM tblStockCode c WHERE c.Deleted = 0 AND c.BusinessGroup IS NOT NULL) g
      LEFT JOIN SYNC_OfflineSpecStockCode s ON s.StockCodeLevel = 0 AND s.StockCodeGroup = g.BusinessGroup AND s.Selected = 1
     ORDER BY g.BusinessGroup;
  ELSEIF StockCodeLevel = 1 THEN
    SELECT g.BusinessGroup, g.StockCodeSubGroup, s.OfflineSpecStockCodeID
      FROM (SELECT DISTINCT c.BusinessGroup, c.StockCodeSubGroup FROM tblStockCode c
             WHERE c.Deleted = 0 AND c.BusinessGroup IS NOT NULL AND c.StockCodeSubGroup IS NOT NULL) g
      LEFT JOIN SYNC_OfflineSpecStockCode s ON s.StockCodeLevel = 1 AND s.StockCodeGroup = g.StockCodeSubGroup AND s.Selected = 1
     ORDER BY g.BusinessGroup, g.StockCodeSubGroup;
  ELSE
    SELECT c.BusinessGroup, c.StockCodeSubGroup, c.StockCodeID, CONCAT(c.StockCode, ' ', c.StockCodeDescription) AS StockCodeText,
           s.OfflineSpecStockCodeID
      FROM tblStockCode c
      LEFT JOIN SYNC_OfflineSpecStockCode s ON s.StockCodeLevel = 2 AND s.StockCodeID = c.StockCodeID AND s.Selected = 1
     WHERE c.Deleted = 0 AND c.BusinessGroup IS NOT NULL AND c.StockCodeSubGroup IS NOT NULL
     ORDER BY c.BusinessGroup, c.StockCodeSubGroup, c.StockCode;
  END IF;
END//
CREATE OR REPLACE PROCEDURE SYNC_OfflineSpecStockCode_Save(StockCodeLevel INT, StockCodeGroup VARCHAR(100), StockCodeID INT, Selected BOOLEAN)
BEGIN
  IF EXISTS (SELECT 1 FROM SYNC_OfflineSpecStockCode s WHERE s.StockCodeLevel = StockCodeLevel
                AND s.StockCodeGroup <=> StockCodeGroup AND s.StockCodeID <=> StockCodeID) THEN
    UPDATE SYNC_OfflineSpecStockCode s SET s.Selected = Selected
     WHERE s.StockCodeLevel = StockCodeLevel AND s.StockCodeGroup <=> StockCodeGroup AND s.StockCodeID <=> StockCodeID;
  ELSEIF Selected THEN
    INSERT INTO SYNC_OfflineSpecStockCode (StockCodeLevel, StockCodeGroup, StockCodeID, Selected)
      VALUES (StockCodeLevel, StockCodeGroup, StockCodeID, 1);
  END IF;
END//
-- The level the stock codes were chosen at; NULL before any choice (the screen then lets one be picked).
CREATE OR REPLACE PROCEDURE SYNC_OfflineSpecStockCode_GetStockCodeLevel()
BEGIN
  SELECT MIN(s.StockCodeLevel) FROM SYNC_OfflineSpecStockCode s WHERE s.Selected = 1;
END//
-- The specs on the device, then the checks of the chosen stock codes that have no spec yet (Status NULL), grouped by
-- business group as frmDownloadSpecs packages them.
CREATE OR REPLACE PROCEDURE SYNC_OfflineSpecStockCode_Status()
BEGIN
  SELECT x.AssessmentGUID, x.AssessmentID, x.BusinessGroup, x.SpecReportFile, x.Status, x.Updated FROM (
    SELECT o.AssessmentGUID, o.AssessmentID, o.BusinessGroup, o.SpecReportFile, o.Status, o.LastUpdate AS Updated
      FROM SYNC_OfflineSpec o
    UNION ALL
    SELECT NULL, a.AssessmentID, c.BusinessGroup, NULL, NULL, NULL
      FROM tblAssessment a JOIN tblStockCode c ON c.StockCodeID = a.StockCodeID
     WHERE a.Active = 1
       AND EXISTS (SELECT 1 FROM SYNC_OfflineSpecStockCode s WHERE s.Selected = 1 AND (
                     (s.StockCodeLevel = 0 AND s.StockCodeGroup = c.BusinessGroup)
                  OR (s.StockCodeLevel = 1 AND s.StockCodeGroup = c.StockCodeSubGroup)
                  OR (s.StockCodeLevel = 2 AND s.StockCodeID = c.StockCodeID)))
       AND NOT EXISTS (SELECT 1 FROM SYNC_OfflineSpec o WHERE o.AssessmentID = a.AssessmentID)) x
  ORDER BY x.BusinessGroup, x.AssessmentID;
END//

-- A spec the server lists: new ones are to be downloaded, known ones changed since their download are Modified.
CREATE OR REPLACE PROCEDURE SYNC_Import_OfflineSpec(AssessmentGUID CHAR(36), AssessmentID INT, BusinessGroup VARCHAR(100),
  LastUpdate DATETIME(3), SyncAnchor BIGINT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor;
  IF EXISTS (SELECT 1 FROM SYNC_OfflineSpec o WHERE o.AssessmentGUID = AssessmentGUID) THEN
    UPDATE SYNC_OfflineSpec o SET o.AssessmentID = AssessmentID, o.BusinessGroup = BusinessGroup,
           o.Status = IF(o.Status = 2, 2, 20), o.Updated = NOW(3)
     WHERE o.AssessmentGUID = AssessmentGUID AND (o.LastUpdate IS NULL OR o.LastUpdate < LastUpdate);
    SET UpdateCount = ROW_COUNT();
  ELSE
    INSERT INTO SYNC_OfflineSpec (AssessmentGUID, AssessmentID, BusinessGroup, Status) VALUES (AssessmentGUID, AssessmentID, BusinessGroup, 2);
    SET InsertCount = 1;
  END IF;
END//
-- Every spec of the device: frmDownloadSpecs fetches the new (2) and the changed (20) ones and says "No change" for the
-- rest, recording their file again.
CREATE OR REPLACE PROCEDURE SYNC_OfflineSpec_DownloadList(SpecStorageMode INT)
BEGIN
  SELECT o.AssessmentGUID, o.AssessmentID, o.SpecReportFile, o.Status, o.LastUpdate FROM SYNC_OfflineSpec o
   WHERE SpecStorageMode > 0 ORDER BY o.AssessmentID;
END//
-- The PDF is on the device: LastUpdate is the spec's own (009 takes it from a package, 007 from the server), else the
-- time of the download; a spec already on the device (30) recorded again keeps its own. 006 and 011 send no LastUpdate.
CREATE OR REPLACE PROCEDURE SYNC_OfflineSpec_FileDownloaded(AssessmentGUID CHAR(36), SpecReportFile VARCHAR(500), LastUpdate DATETIME(3))
BEGIN
  UPDATE SYNC_OfflineSpec o SET o.SpecReportFile = SpecReportFile, o.LastUpdate = COALESCE(LastUpdate, IF(o.Status = 30, o.LastUpdate, NULL), NOW(3)), o.Status = 30,
         o.Updated = NOW(3) WHERE o.AssessmentGUID = AssessmentGUID;
  IF ROW_COUNT() = 0 THEN
    INSERT IGNORE INTO SYNC_OfflineSpec (AssessmentGUID, SpecReportFile, Status, LastUpdate) VALUES (AssessmentGUID, SpecReportFile, 30, COALESCE(LastUpdate, NOW(3)));
  END IF;
END//
DELIMITER ;
