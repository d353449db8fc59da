-- Checks and master data in the sync (central side; loaded after the QC tables, here and in LanvalorQC_Mobile):
-- - up (U, every sync): a check completed on a device, as its rows in tblResponse, tblResponseHeader,
--   tblResponseQuestion, tblResponseQuestionSample and tblResponseFooter (the device's SYNC_Export_* give them). A check
--   is known by its ResponseGUID (its ResponseID is the device's own); its rows by their header/question/footer (a
--   sample by the device's ResponseSampleID: a sample set holds several) within it, so a check sent again replaces its rows.
-- - down (D, full sync): the master data a check on the device reads: stock codes, suppliers, check types, checks
--   (assessments) with their headers, questions and footers. SyncAnchor is the change counter as for the other synced
--   tables (rows loaded with the schema keep 0: each database is loaded with them).
ALTER TABLE tblStockCode ADD COLUMN IF NOT EXISTS BusinessGroup VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS SyncAnchor BIGINT NOT NULL DEFAULT 0;
ALTER TABLE tblSupplier ADD COLUMN IF NOT EXISTS SyncAnchor BIGINT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS SyncAnchor BIGINT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessment ADD COLUMN IF NOT EXISTS SyncAnchor BIGINT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentHeader ADD COLUMN IF NOT EXISTS SyncAnchor BIGINT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentQuestion ADD COLUMN IF NOT EXISTS SyncAnchor BIGINT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentFooter ADD COLUMN IF NOT EXISTS SyncAnchor BIGINT NOT NULL DEFAULT 0;
-- A child check of a multi-check keeps its parent's GUID (as on the device).
ALTER TABLE tblResponse ADD COLUMN IF NOT EXISTS ParentResponseGUID CHAR(36) NULL;
ALTER TABLE tblResponseQuestionSample ADD COLUMN IF NOT EXISTS DeviceSampleID INT NULL;

DELIMITER //
CREATE OR REPLACE TRIGGER tblStockCode_SyncInsert BEFORE INSERT ON tblStockCode FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblStockCode_SyncUpdate BEFORE UPDATE ON tblStockCode FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblSupplier_SyncInsert BEFORE INSERT ON tblSupplier FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblSupplier_SyncUpdate BEFORE UPDATE ON tblSupplier FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessmentType_SyncInsert BEFORE INSERT ON tblAssessmentType FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessmentType_SyncUpdate BEFORE UPDATE ON tblAssessmentType FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessment_SyncInsert BEFORE INSERT ON tblAssessment FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessment_SyncUpdate BEFORE UPDATE ON tblAssessment FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessmentHeader_SyncInsert BEFORE INSERT ON tblAssessmentHeader FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessmentHeader_SyncUpdate BEFORE UPDATE ON tblAssessmentHeader FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessmentQuestion_SyncInsert BEFORE INSERT ON tblAssessmentQuestion FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessmentQuestion_SyncUpdate BEFORE UPDATE ON tblAssessmentQuestion FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessmentFooter_SyncInsert BEFORE INSERT ON tblAssessmentFooter FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//
CREATE OR REPLACE TRIGGER tblAssessmentFooter_SyncUpdate BEFORE UPDATE ON tblAssessmentFooter FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//

-- Master data after the device's anchor, oldest change first.
CREATE OR REPLACE PROCEDURE SYNC_Select_StockCode(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT s.StockCodeID, s.StockCode, s.StockCodeDescription, s.Deleted, s.StockCodeArea, s.StockCodeGroup, s.StockCodeSubGroup,
         s.BusinessGroup, s.SyncAnchor
    FROM tblStockCode s WHERE s.SyncAnchor > LastReceived ORDER BY s.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_Select_Supplier(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT s.SupplierID, s.SupplierCode, s.SupplierName, s.Email, s.ImmediateSupplierReport, s.SyncAnchor
    FROM tblSupplier s WHERE s.SyncAnchor > LastReceived ORDER BY s.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_Select_AssessmentType(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT t.AssessmentTypeID, t.AssessmentTypeName, t.AssessmentFormatID, t.ProcedureURL, t.ValidateHeaderSP, t.Deleted,
         t.QCActionActionType, t.QCActionAction, t.SyncAnchor
    FROM tblAssessmentType t WHERE t.SyncAnchor > LastReceived ORDER BY t.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_Select_Assessment(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT a.AssessmentID, a.AssessmentTypeID, a.AssessmentName, a.StockCodeID, a.GuidanceID, a.DisplayMode, a.Active, a.Version,
         a.AssessmentStatusID, a.ExpiryDate, a.PreviousAssessmentID, a.Expired_NotificationGroupID, a.SyncAnchor
    FROM tblAssessment a WHERE a.SyncAnchor > LastReceived ORDER BY a.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_Select_AssessmentHeader(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT h.AssessmentHeaderID, h.AssessmentTypeID, h.HeaderText, h.DataTypeID, h.DataLookupID, h.CustomLookupID, h.Lookup_DataTypeID,
         h.HeaderOrder, h.ResponseRequired, h.ClearForNewCheck, h.AllowEdit, h.AllowCopy, h.AllowMultiSelect, h.VariableItem,
         h.IsMultiCheckUnique, h.SourceObjectColumn, h.SyncAnchor
    FROM tblAssessmentHeader h WHERE h.SyncAnchor > LastReceived ORDER BY h.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_Select_AssessmentQuestion(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT q.AssessmentQuestionID, q.AssessmentID, q.QuestionText, q.DataTypeID, q.QuestionLevel, q.QuestionOrder,
         q.Acceptable_Numeric_Min, q.Acceptable_Numeric_Max, q.HasSamples, q.MinSampleCount, q.SampleSummaryID, q.Sample_DataTypeID,
         q.InstrumentID, q.ParentQuestionID, q.DataLookupID, q.CustomLookupID, q.ResponseRequired, q.ScoreCalculationID,
         q.ResponseFormula, q.ScoreFormula, q.GuidanceID, q.ShortGuidance, q.Hide, q.CopyRepeatCheck, q.SyncAnchor
    FROM tblAssessmentQuestion q WHERE q.SyncAnchor > LastReceived ORDER BY q.SyncAnchor LIMIT BatchSize;
END//
CREATE OR REPLACE PROCEDURE SYNC_Select_AssessmentFooter(LastReceived BIGINT, ClientID INT, BatchSize INT)
BEGIN
  SELECT f.AssessmentFooterID, f.AssessmentTypeID, f.FooterText, f.DataTypeID, f.DataLookupID, f.CustomLookupID, f.FooterOrder,
         f.ResponseRequired, f.SyncAnchor
    FROM tblAssessmentFooter f WHERE f.SyncAnchor > LastReceived ORDER BY f.SyncAnchor LIMIT BatchSize;
END//

-- A check sent by a device: added, or its central row brought up to the device's.
CREATE OR REPLACE PROCEDURE SYNC_Server_Import_Response(ResponseGUID CHAR(36), AssessmentID INT, AssessmentTypeID INT, UserID INT,
  StartDate DATETIME(3), EndDate DATETIME(3), ResponseStatus INT, Comments LONGTEXT, QuantityReceived INT, QuantityChecked INT,
  QuantityAccepted INT, QuantityRejected INT, QuantityReplaced INT, Recommended_Score DECIMAL(18,4), Recommended_QAFlagID INT,
  Actual_Score DECIMAL(18,4), Actual_QAFlagID INT, QAActionID INT, NotificationSent BOOLEAN, Hidden BOOLEAN, Deleted BOOLEAN,
  ParentResponseGUID CHAR(36), ClientID INT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = 0;
  IF EXISTS (SELECT 1 FROM tblResponse r WHERE r.ResponseGUID = ResponseGUID) THEN
    UPDATE tblResponse r SET r.AssessmentID = AssessmentID, r.AssessmentTypeID = AssessmentTypeID, r.UserID = UserID,
           r.StartDate = StartDate, r.EndDate = EndDate, r.ResponseStatus = ResponseStatus, r.Comments = Comments,
           r.QuantityReceived = QuantityReceived, r.QuantityChecked = QuantityChecked, r.QuantityAccepted = QuantityAccepted,
           r.QuantityRejected = QuantityRejected, r.QuantityReplaced = QuantityReplaced, r.Recommended_Score = Recommended_Score,
           r.Recommended_QAFlagID = Recommended_QAFlagID, r.Actual_Score = Actual_Score, r.Actual_QAFlagID = Actual_QAFlagID,
           r.QAActionID = QAActionID, r.NotificationSent = COALESCE(NotificationSent, 0), r.Hidden = COALESCE(Hidden, 0),
           r.Deleted = COALESCE(Deleted, 0), r.ParentResponseGUID = ParentResponseGUID
     WHERE r.ResponseGUID = ResponseGUID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblResponse (ResponseGUID, AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Comments,
        QuantityReceived, QuantityChecked, QuantityAccepted, QuantityRejected, QuantityReplaced, Recommended_Score, Recommended_QAFlagID,
        Actual_Score, Actual_QAFlagID, QAActionID, NotificationSent, Hidden, Deleted, ParentResponseGUID)
    VALUES (ResponseGUID, AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Comments,
        QuantityReceived, QuantityChecked, QuantityAccepted, QuantityRejected, QuantityReplaced, Recommended_Score, Recommended_QAFlagID,
        Actual_Score, Actual_QAFlagID, QAActionID, COALESCE(NotificationSent, 0), COALESCE(Hidden, 0), COALESCE(Deleted, 0), ParentResponseGUID);
    SET InsertCount = 1;
  END IF;
END//
CREATE OR REPLACE PROCEDURE SYNC_Server_Import_ResponseHeader(ResponseGUID CHAR(36), AssessmentHeaderID INT, Response VARCHAR(500),
  SourceID INT, Header_Boolean BOOLEAN, Header_Date DATETIME(3), Header_Numeric DECIMAL(18,4), ClientID INT,
  OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  DECLARE vResponseID INT;
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = 0;
  SELECT r.ResponseID INTO vResponseID FROM tblResponse r WHERE r.ResponseGUID = ResponseGUID;
  IF EXISTS (SELECT 1 FROM tblResponseHeader h WHERE h.ResponseID = vResponseID AND h.AssessmentHeaderID = AssessmentHeaderID) THEN
    UPDATE tblResponseHeader h SET h.Response = Response, h.SourceID = SourceID, h.Header_Boolean = Header_Boolean,
           h.Header_Date = Header_Date, h.Header_Numeric = Header_Numeric
     WHERE h.ResponseID = vResponseID AND h.AssessmentHeaderID = AssessmentHeaderID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID, Header_Boolean, Header_Date, Header_Numeric)
    VALUES (vResponseID, AssessmentHeaderID, Response, SourceID, Header_Boolean, Header_Date, Header_Numeric);
    SET InsertCount = 1;
  END IF;
END//
CREATE OR REPLACE PROCEDURE SYNC_Server_Import_ResponseQuestion(ResponseGUID CHAR(36), AssessmentQuestionID INT, Response VARCHAR(500),
  SourceID INT, Response_Boolean BOOLEAN, Response_Date DATETIME(3), Response_Numeric DECIMAL(18,4), QuestionComment LONGTEXT,
  Score DECIMAL(18,4), QAFlagID INT, ClientID INT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  DECLARE vResponseID INT;
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = 0;
  SELECT r.ResponseID INTO vResponseID FROM tblResponse r WHERE r.ResponseGUID = ResponseGUID;
  IF EXISTS (SELECT 1 FROM tblResponseQuestion q WHERE q.ResponseID = vResponseID AND q.AssessmentQuestionID = AssessmentQuestionID) THEN
    UPDATE tblResponseQuestion q SET q.Response = Response, q.SourceID = SourceID, q.Response_Boolean = Response_Boolean,
           q.Response_Date = Response_Date, q.Response_Numeric = Response_Numeric, q.QuestionComment = QuestionComment,
           q.Score = Score, q.QAFlagID = QAFlagID
     WHERE q.ResponseID = vResponseID AND q.AssessmentQuestionID = AssessmentQuestionID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response, SourceID, Response_Boolean, Response_Date,
        Response_Numeric, QuestionComment, Score, QAFlagID)
    VALUES (vResponseID, AssessmentQuestionID, Response, SourceID, Response_Boolean, Response_Date, Response_Numeric,
        QuestionComment, Score, QAFlagID);
    SET InsertCount = 1;
  END IF;
END//
CREATE OR REPLACE PROCEDURE SYNC_Server_Import_ResponseQuestionSample(ResponseGUID CHAR(36), AssessmentQuestionID INT, SampleNo INT,
  Sample_Numeric DOUBLE, Sample_Boolean BOOLEAN, Recommended_QAFlagID INT, ResponseSampleID INT, ClientID INT,
  OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  DECLARE vResponseID, vQuestionID INT;
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = 0;
  SELECT r.ResponseID INTO vResponseID FROM tblResponse r WHERE r.ResponseGUID = ResponseGUID;
  SELECT q.ResponseQuestionID INTO vQuestionID FROM tblResponseQuestion q
   WHERE q.ResponseID = vResponseID AND q.AssessmentQuestionID = AssessmentQuestionID LIMIT 1;
  IF EXISTS (SELECT 1 FROM tblResponseQuestionSample s WHERE s.ResponseID = vResponseID AND s.DeviceSampleID = ResponseSampleID) THEN
    UPDATE tblResponseQuestionSample s SET s.ResponseQuestionID = vQuestionID, s.SampleNo = SampleNo, s.Sample_Numeric = Sample_Numeric,
           s.Sample_Boolean = Sample_Boolean, s.Recommended_QAFlagID = Recommended_QAFlagID
     WHERE s.ResponseID = vResponseID AND s.DeviceSampleID = ResponseSampleID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblResponseQuestionSample (ResponseQuestionID, ResponseID, AssessmentQuestionID, SampleNo, Sample_Numeric, Sample_Boolean,
        Recommended_QAFlagID, DeviceSampleID)
    VALUES (vQuestionID, vResponseID, AssessmentQuestionID, SampleNo, Sample_Numeric, Sample_Boolean, Recommended_QAFlagID, ResponseSampleID);
    SET InsertCount = 1;
  END IF;
END//
CREATE OR REPLACE PROCEDURE SYNC_Server_Import_ResponseFooter(ResponseGUID CHAR(36), AssessmentFooterID INT, Response VARCHAR(500),
  SourceID INT, Footer_Boolean BOOLEAN, Footer_Date DATETIME(3), Footer_Numeric DECIMAL(18,4), ClientID INT,
  OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  DECLARE vResponseID INT;
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = 0;
  SELECT r.ResponseID INTO vResponseID FROM tblResponse r WHERE r.ResponseGUID = ResponseGUID;
  IF EXISTS (SELECT 1 FROM tblResponseFooter f WHERE f.ResponseID = vResponseID AND f.AssessmentFooterID = AssessmentFooterID) THEN
    UPDATE tblResponseFooter f SET f.Response = Response, f.SourceID = SourceID, f.Footer_Boolean = Footer_Boolean,
           f.Footer_Date = Footer_Date, f.Footer_Numeric = Footer_Numeric
     WHERE f.ResponseID = vResponseID AND f.AssessmentFooterID = AssessmentFooterID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblResponseFooter (ResponseID, AssessmentFooterID, Response, SourceID, Footer_Boolean, Footer_Date, Footer_Numeric)
    VALUES (vResponseID, AssessmentFooterID, Response, SourceID, Footer_Boolean, Footer_Date, Footer_Numeric);
    SET InsertCount = 1;
  END IF;
END//
DELIMITER ;

INSERT INTO SYNC_Table (TableName, Direction, SelectSP, ImportSP, LightSync, HasImages, SortOrder) VALUES
  ('tblResponse', 'U', 'SYNC_Export_Response', 'SYNC_Server_Import_Response', 1, 0, 2),
  ('tblResponseHeader', 'U', 'SYNC_Export_ResponseHeader', 'SYNC_Server_Import_ResponseHeader', 1, 0, 3),
  ('tblResponseQuestion', 'U', 'SYNC_Export_ResponseQuestion', 'SYNC_Server_Import_ResponseQuestion', 1, 0, 4),
  ('tblResponseQuestionSample', 'U', 'SYNC_Export_ResponseQuestionSample', 'SYNC_Server_Import_ResponseQuestionSample', 1, 0, 5),
  ('tblResponseFooter', 'U', 'SYNC_Export_ResponseFooter', 'SYNC_Server_Import_ResponseFooter', 1, 0, 6),
  ('tblStockCode', 'D', 'SYNC_Select_StockCode', 'SYNC_Import_StockCode', 0, 0, 4),
  ('tblSupplier', 'D', 'SYNC_Select_Supplier', 'SYNC_Import_Supplier', 0, 0, 4),
  ('tblAssessmentType', 'D', 'SYNC_Select_AssessmentType', 'SYNC_Import_AssessmentType', 0, 0, 5),
  ('tblAssessment', 'D', 'SYNC_Select_Assessment', 'SYNC_Import_Assessment', 0, 0, 6),
  ('tblAssessmentHeader', 'D', 'SYNC_Select_AssessmentHeader', 'SYNC_Import_AssessmentHeader', 0, 0, 7),
  ('tblAssessmentQuestion', 'D', 'SYNC_Select_AssessmentQuestion', 'SYNC_Import_AssessmentQuestion', 0, 0, 7),
  ('tblAssessmentFooter', 'D', 'SYNC_Select_AssessmentFooter', 'SYNC_Import_AssessmentFooter', 0, 0, 7);
