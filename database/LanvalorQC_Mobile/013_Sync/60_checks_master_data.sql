-- Checks and master data in the sync (device side; the central side is LanvalorQC/70_Sync): a completed check goes up
-- with its rows, the master data the checks read comes down in a full sync.
-- A check's SyncAnchor is set on every local change (as for the other synced tables); its rows go up with it: the
-- export of each of its tables gives the check's anchor, so each table's LastSent follows the checks sent. Only
-- completed checks (ResponseStatus 1) go up. Rows loaded with the schema keep 0.
ALTER TABLE tblResponse ADD COLUMN IF NOT EXISTS SyncAnchor BIGINT NOT NULL DEFAULT 0;

DELIMITER //
CREATE OR REPLACE TRIGGER tblResponse_SyncInsert BEFORE INSERT ON tblResponse FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
  -- the check is known by its GUID on the server (SAVE_Response gives one; a check written otherwise gets one here)
  IF NEW.ResponseGUID IS NULL THEN SET NEW.ResponseGUID = UUID(); END IF;
END//
CREATE OR REPLACE TRIGGER tblResponse_SyncUpdate BEFORE UPDATE ON tblResponse FOR EACH ROW
BEGIN
  IF @sync_import IS NULL THEN SET NEW.SyncAnchor = NEXTVAL(SYNC_ChangeSeq); END IF;
END//

-- The completed checks changed after the last one sent, and their rows.
CREATE OR REPLACE PROCEDURE SYNC_Export_Response(LastSent BIGINT)
BEGIN
  SELECT r.ResponseGUID, r.AssessmentID, r.AssessmentTypeID, r.UserID, r.StartDate, r.EndDate, r.ResponseStatus, r.Comments,
         r.QuantityReceived, r.QuantityChecked, r.QuantityAccepted, r.QuantityRejected, r.QuantityReplaced, r.Recommended_Score,
         r.Recommended_QAFlagID, r.Actual_Score, r.Actual_QAFlagID, r.QAActionID, r.NotificationSent, r.Hidden, r.Deleted,
         r.ParentResponseGUID, r.SyncAnchor
    FROM tblResponse r WHERE r.ResponseStatus = 1 AND r.SyncAnchor > LastSent ORDER BY r.SyncAnchor;
END//
CREATE OR REPLACE PROCEDURE SYNC_Export_ResponseHeader(LastSent BIGINT)
BEGIN
  SELECT r.ResponseGUID, h.AssessmentHeaderID, h.Response, h.SourceID, h.Header_Boolean, h.Header_Date, h.Header_Numeric, r.SyncAnchor
    FROM tblResponseHeader h JOIN tblResponse r ON r.ResponseID = h.ResponseID
   WHERE r.ResponseStatus = 1 AND r.SyncAnchor > LastSent ORDER BY r.SyncAnchor, h.ResponseHeaderID;
END//
CREATE OR REPLACE PROCEDURE SYNC_Export_ResponseQuestion(LastSent BIGINT)
BEGIN
  SELECT r.ResponseGUID, q.AssessmentQuestionID, q.Response, q.SourceID, q.Response_Boolean, q.Response_Date, q.Response_Numeric,
         q.QuestionComment, q.Score, q.QAFlagID, r.SyncAnchor
    FROM tblResponseQuestion q JOIN tblResponse r ON r.ResponseID = q.ResponseID
   WHERE r.ResponseStatus = 1 AND r.SyncAnchor > LastSent ORDER BY r.SyncAnchor, q.ResponseQuestionID;
END//
CREATE OR REPLACE PROCEDURE SYNC_Export_ResponseQuestionSample(LastSent BIGINT)
BEGIN
  SELECT r.ResponseGUID, s.AssessmentQuestionID, s.SampleNo, s.Sample_Numeric, s.Sample_Boolean, s.Recommended_QAFlagID, s.ResponseSampleID,
         r.SyncAnchor
    FROM tblResponseQuestionSample s JOIN tblResponse r ON r.ResponseID = s.ResponseID
   WHERE r.ResponseStatus = 1 AND r.SyncAnchor > LastSent ORDER BY r.SyncAnchor, s.ResponseSampleID;
END//
CREATE OR REPLACE PROCEDURE SYNC_Export_ResponseFooter(LastSent BIGINT)
BEGIN
  SELECT r.ResponseGUID, f.AssessmentFooterID, f.Response, f.SourceID, f.Footer_Boolean, f.Footer_Date, f.Footer_Numeric, r.SyncAnchor
    FROM tblResponseFooter f JOIN tblResponse r ON r.ResponseID = f.ResponseID
   WHERE r.ResponseStatus = 1 AND r.SyncAnchor > LastSent ORDER BY r.SyncAnchor, f.ResponseFooterID;
END//

-- Completed checks not yet sent (QC Mobile asks before it closes; a QC action offline keeps them from the supplier).
CREATE OR REPLACE PROCEDURE SYNC_Warning_Response()
BEGIN
  SELECT r.ResponseID, r.StartDate FROM tblResponse r
   WHERE r.ResponseStatus = 1 AND r.SyncAnchor > COALESCE((SELECT a.LastSent FROM SYNC_Anchor a WHERE a.TableName = 'tblResponse'), 0)
   ORDER BY r.StartDate;
END//

-- The server's master data: each row added or replaced by its ID.
CREATE OR REPLACE PROCEDURE SYNC_Import_StockCode(StockCodeID INT, StockCode VARCHAR(50), StockCodeDescription VARCHAR(200), Deleted BOOLEAN,
  StockCodeArea VARCHAR(100), StockCodeGroup VARCHAR(100), StockCodeSubGroup VARCHAR(100), BusinessGroup VARCHAR(100), SyncAnchor BIGINT,
  OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor, @sync_import = 1;
  IF EXISTS (SELECT 1 FROM tblStockCode s WHERE s.StockCodeID = StockCodeID) THEN
    UPDATE tblStockCode s SET s.StockCode = StockCode, s.StockCodeDescription = StockCodeDescription, s.Deleted = COALESCE(Deleted, 0),
           s.StockCodeArea = StockCodeArea, s.StockCodeGroup = StockCodeGroup, s.StockCodeSubGroup = StockCodeSubGroup,
           s.BusinessGroup = BusinessGroup WHERE s.StockCodeID = StockCodeID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblStockCode (StockCodeID, StockCode, StockCodeDescription, Deleted, StockCodeArea, StockCodeGroup, StockCodeSubGroup, BusinessGroup)
    VALUES (StockCodeID, StockCode, StockCodeDescription, COALESCE(Deleted, 0), StockCodeArea, StockCodeGroup, StockCodeSubGroup, BusinessGroup);
    SET InsertCount = 1;
  END IF;
  SET @sync_import = NULL;
END//
CREATE OR REPLACE PROCEDURE SYNC_Import_Supplier(SupplierID INT, SupplierCode VARCHAR(50), SupplierName VARCHAR(200), Email VARCHAR(200),
  ImmediateSupplierReport BOOLEAN, SyncAnchor BIGINT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor, @sync_import = 1;
  IF EXISTS (SELECT 1 FROM tblSupplier s WHERE s.SupplierID = SupplierID) THEN
    UPDATE tblSupplier s SET s.SupplierCode = SupplierCode, s.SupplierName = SupplierName, s.Email = Email,
           s.ImmediateSupplierReport = COALESCE(ImmediateSupplierReport, 0) WHERE s.SupplierID = SupplierID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblSupplier (SupplierID, SupplierCode, SupplierName, Email, ImmediateSupplierReport)
    VALUES (SupplierID, SupplierCode, SupplierName, Email, COALESCE(ImmediateSupplierReport, 0));
    SET InsertCount = 1;
  END IF;
  SET @sync_import = NULL;
END//
CREATE OR REPLACE PROCEDURE SYNC_Import_AssessmentType(AssessmentTypeID INT, AssessmentTypeName VARCHAR(200), AssessmentFormatID INT,
  ProcedureURL VARCHAR(500), ValidateHeaderSP VARCHAR(200), Deleted BOOLEAN, QCActionActionType INT, QCActionAction VARCHAR(500),
  SyncAnchor BIGINT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor, @sync_import = 1;
  IF EXISTS (SELECT 1 FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID) THEN
    UPDATE tblAssessmentType t SET t.AssessmentTypeName = AssessmentTypeName, t.AssessmentFormatID = COALESCE(AssessmentFormatID, 0),
           t.ProcedureURL = ProcedureURL, t.ValidateHeaderSP = ValidateHeaderSP, t.Deleted = COALESCE(Deleted, 0),
           t.QCActionActionType = COALESCE(QCActionActionType, 0), t.QCActionAction = QCActionAction
     WHERE t.AssessmentTypeID = AssessmentTypeID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName, AssessmentFormatID, ProcedureURL, ValidateHeaderSP, Deleted,
        QCActionActionType, QCActionAction)
    VALUES (AssessmentTypeID, AssessmentTypeName, COALESCE(AssessmentFormatID, 0), ProcedureURL, ValidateHeaderSP, COALESCE(Deleted, 0),
        COALESCE(QCActionActionType, 0), QCActionAction);
    SET InsertCount = 1;
  END IF;
  SET @sync_import = NULL;
END//
CREATE OR REPLACE PROCEDURE SYNC_Import_Assessment(AssessmentID INT, AssessmentTypeID INT, AssessmentName VARCHAR(200), StockCodeID INT,
  GuidanceID INT, DisplayMode INT, Active BOOLEAN, Version INT, AssessmentStatusID INT, ExpiryDate DATETIME(3), PreviousAssessmentID INT,
  Expired_NotificationGroupID INT, SyncAnchor BIGINT, OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor, @sync_import = 1;
  IF EXISTS (SELECT 1 FROM tblAssessment a WHERE a.AssessmentID = AssessmentID) THEN
    UPDATE tblAssessment a SET a.AssessmentTypeID = AssessmentTypeID, a.AssessmentName = AssessmentName, a.StockCodeID = StockCodeID,
           a.GuidanceID = GuidanceID, a.DisplayMode = COALESCE(DisplayMode, 0), a.Active = COALESCE(Active, 1), a.Version = COALESCE(Version, 1),
           a.AssessmentStatusID = COALESCE(AssessmentStatusID, 3), a.ExpiryDate = ExpiryDate, a.PreviousAssessmentID = PreviousAssessmentID,
           a.Expired_NotificationGroupID = Expired_NotificationGroupID
     WHERE a.AssessmentID = AssessmentID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, StockCodeID, GuidanceID, DisplayMode, Active, Version,
        AssessmentStatusID, ExpiryDate, PreviousAssessmentID, Expired_NotificationGroupID)
    VALUES (AssessmentID, AssessmentTypeID, AssessmentName, StockCodeID, GuidanceID, COALESCE(DisplayMode, 0), COALESCE(Active, 1),
        COALESCE(Version, 1), COALESCE(AssessmentStatusID, 3), ExpiryDate, PreviousAssessmentID, Expired_NotificationGroupID);
    SET InsertCount = 1;
  END IF;
  SET @sync_import = NULL;
END//
CREATE OR REPLACE PROCEDURE SYNC_Import_AssessmentHeader(AssessmentHeaderID INT, AssessmentTypeID INT, HeaderText VARCHAR(200),
  DataTypeID INT, DataLookupID INT, CustomLookupID INT, Lookup_DataTypeID INT, HeaderOrder INT, ResponseRequired BOOLEAN,
  ClearForNewCheck BOOLEAN, AllowEdit BOOLEAN, AllowCopy BOOLEAN, AllowMultiSelect BOOLEAN, VariableItem BOOLEAN,
  IsMultiCheckUnique BOOLEAN, SourceObjectColumn VARCHAR(100), SyncAnchor BIGINT, OUT InsertCount INT, OUT UpdateCount INT,
  OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor, @sync_import = 1;
  IF EXISTS (SELECT 1 FROM tblAssessmentHeader h WHERE h.AssessmentHeaderID = AssessmentHeaderID) THEN
    UPDATE tblAssessmentHeader h SET h.AssessmentTypeID = AssessmentTypeID, h.HeaderText = HeaderText, h.DataTypeID = DataTypeID,
           h.DataLookupID = DataLookupID, h.CustomLookupID = CustomLookupID, h.Lookup_DataTypeID = Lookup_DataTypeID,
           h.HeaderOrder = COALESCE(HeaderOrder, 0), h.ResponseRequired = COALESCE(ResponseRequired, 0),
           h.ClearForNewCheck = COALESCE(ClearForNewCheck, 1), h.AllowEdit = COALESCE(AllowEdit, 1), h.AllowCopy = COALESCE(AllowCopy, 1),
           h.AllowMultiSelect = COALESCE(AllowMultiSelect, 0), h.VariableItem = COALESCE(VariableItem, 0),
           h.IsMultiCheckUnique = COALESCE(IsMultiCheckUnique, 0), h.SourceObjectColumn = SourceObjectColumn
     WHERE h.AssessmentHeaderID = AssessmentHeaderID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, CustomLookupID,
        Lookup_DataTypeID, HeaderOrder, ResponseRequired, ClearForNewCheck, AllowEdit, AllowCopy, AllowMultiSelect, VariableItem,
        IsMultiCheckUnique, SourceObjectColumn)
    VALUES (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, CustomLookupID, Lookup_DataTypeID,
        COALESCE(HeaderOrder, 0), COALESCE(ResponseRequired, 0), COALESCE(ClearForNewCheck, 1), COALESCE(AllowEdit, 1),
        COALESCE(AllowCopy, 1), COALESCE(AllowMultiSelect, 0), COALESCE(VariableItem, 0), COALESCE(IsMultiCheckUnique, 0), SourceObjectColumn);
    SET InsertCount = 1;
  END IF;
  SET @sync_import = NULL;
END//
CREATE OR REPLACE PROCEDURE SYNC_Import_AssessmentQuestion(AssessmentQuestionID INT, AssessmentID INT, QuestionText VARCHAR(500),
  DataTypeID INT, QuestionLevel INT, QuestionOrder INT, Acceptable_Numeric_Min DECIMAL(18,4), Acceptable_Numeric_Max DECIMAL(18,4),
  HasSamples BOOLEAN, MinSampleCount INT, SampleSummaryID INT, Sample_DataTypeID INT, InstrumentID INT, ParentQuestionID INT,
  DataLookupID INT, CustomLookupID INT, ResponseRequired BOOLEAN, ScoreCalculationID INT, ResponseFormula VARCHAR(500),
  ScoreFormula VARCHAR(500), GuidanceID INT, ShortGuidance VARCHAR(500), Hide BOOLEAN, CopyRepeatCheck BOOLEAN, SyncAnchor BIGINT,
  OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor, @sync_import = 1;
  IF EXISTS (SELECT 1 FROM tblAssessmentQuestion q WHERE q.AssessmentQuestionID = AssessmentQuestionID) THEN
    UPDATE tblAssessmentQuestion q SET q.AssessmentID = AssessmentID, q.QuestionText = QuestionText, q.DataTypeID = DataTypeID,
           q.QuestionLevel = COALESCE(QuestionLevel, 1), q.QuestionOrder = COALESCE(QuestionOrder, 0),
           q.Acceptable_Numeric_Min = Acceptable_Numeric_Min, q.Acceptable_Numeric_Max = Acceptable_Numeric_Max,
           q.HasSamples = COALESCE(HasSamples, 0), q.MinSampleCount = MinSampleCount, q.SampleSummaryID = SampleSummaryID,
           q.Sample_DataTypeID = Sample_DataTypeID, q.InstrumentID = InstrumentID, q.ParentQuestionID = ParentQuestionID,
           q.DataLookupID = DataLookupID, q.CustomLookupID = CustomLookupID, q.ResponseRequired = COALESCE(ResponseRequired, 0),
           q.ScoreCalculationID = ScoreCalculationID, q.ResponseFormula = ResponseFormula, q.ScoreFormula = ScoreFormula,
           q.GuidanceID = GuidanceID, q.ShortGuidance = ShortGuidance, q.Hide = COALESCE(Hide, 0), q.CopyRepeatCheck = COALESCE(CopyRepeatCheck, 0)
     WHERE q.AssessmentQuestionID = AssessmentQuestionID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionLevel, QuestionOrder,
        Acceptable_Numeric_Min, Acceptable_Numeric_Max, HasSamples, MinSampleCount, SampleSummaryID, Sample_DataTypeID, InstrumentID,
        ParentQuestionID, DataLookupID, CustomLookupID, ResponseRequired, ScoreCalculationID, ResponseFormula, ScoreFormula, GuidanceID,
        ShortGuidance, Hide, CopyRepeatCheck)
    VALUES (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, COALESCE(QuestionLevel, 1), COALESCE(QuestionOrder, 0),
        Acceptable_Numeric_Min, Acceptable_Numeric_Max, COALESCE(HasSamples, 0), MinSampleCount, SampleSummaryID, Sample_DataTypeID,
        InstrumentID, ParentQuestionID, DataLookupID, CustomLookupID, COALESCE(ResponseRequired, 0), ScoreCalculationID, ResponseFormula,
        ScoreFormula, GuidanceID, ShortGuidance, COALESCE(Hide, 0), COALESCE(CopyRepeatCheck, 0));
    SET InsertCount = 1;
  END IF;
  SET @sync_import = NULL;
END//
CREATE OR REPLACE PROCEDURE SYNC_Import_AssessmentFooter(AssessmentFooterID INT, AssessmentTypeID INT, FooterText VARCHAR(200),
  DataTypeID INT, DataLookupID INT, CustomLookupID INT, FooterOrder INT, ResponseRequired BOOLEAN, SyncAnchor BIGINT,
  OUT InsertCount INT, OUT UpdateCount INT, OUT ReceivedAnchor BIGINT)
BEGIN
  SET InsertCount = 0, UpdateCount = 0, ReceivedAnchor = SyncAnchor, @sync_import = 1;
  IF EXISTS (SELECT 1 FROM tblAssessmentFooter f WHERE f.AssessmentFooterID = AssessmentFooterID) THEN
    UPDATE tblAssessmentFooter f SET f.AssessmentTypeID = AssessmentTypeID, f.FooterText = FooterText, f.DataTypeID = DataTypeID,
           f.DataLookupID = DataLookupID, f.CustomLookupID = CustomLookupID, f.FooterOrder = COALESCE(FooterOrder, 0),
           f.ResponseRequired = COALESCE(ResponseRequired, 0) WHERE f.AssessmentFooterID = AssessmentFooterID;
    SET UpdateCount = 1;
  ELSE
    INSERT INTO tblAssessmentFooter (AssessmentFooterID, AssessmentTypeID, FooterText, DataTypeID, DataLookupID, CustomLookupID,
        FooterOrder, ResponseRequired)
    VALUES (AssessmentFooterID, AssessmentTypeID, FooterText, DataTypeID, DataLookupID, CustomLookupID, COALESCE(FooterOrder, 0),
        COALESCE(ResponseRequired, 0));
    SET InsertCount = 1;
  END IF;
  SET @sync_import = NULL;
END//
DELIMITER ;
