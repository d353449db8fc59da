-- QC Mobile (012) batch checks (frmBatchCheck, through 011 BatchCheckResponse and clsResponse's multi-check methods):
-- the items waiting for a check, the check type they are checked with (a multi-check, format 5 MultipleReportPerChild,
-- named by option 144 BatchCheckAssessmentTypeId), the header each item gives its check, and the parent/child link of
-- a saved multi-check.

-- Items received (e.g. announced by the supplier's message) that wait for a check of AssessmentTypeID. An item is
-- pending until a check of that type holds its Reference in the header row whose SourceObjectColumn is 'Reference'.
CREATE TABLE IF NOT EXISTS tblBatchCheckItem (
  BatchCheckItemID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentTypeID INT NOT NULL,
  SupplierID INT NULL,
  StockCodeID INT NULL,
  Reference VARCHAR(100) NOT NULL,
  QuantityReceived INT NULL,
  DateReceived DATETIME(3) NOT NULL DEFAULT NOW(3)
);
-- A child check of a multi-check keeps its parent's GUID (clsResponse.SaveResponse_Multi sends @ParentResponseGUID).
ALTER TABLE tblResponse ADD COLUMN IF NOT EXISTS ParentResponseGUID CHAR(36) NULL;
-- How a question's answers over the child checks of a multi-check are summed up (SampleSummaryID numbering).
ALTER TABLE tblAssessmentQuestion ADD COLUMN IF NOT EXISTS Multi_SampleSummaryID INT NULL;

DELIMITER //
-- frmBatchCheck (BatchCheckResponse.GetBatchCheckSqlCommand, option 145 BatchCheckCommand): the pending items of the
-- type, oldest first, each with an empty Select tick; Lookup_ columns are hidden and feed QRY_BatchCheck_TempHeader.
CREATE OR REPLACE PROCEDURE QRY_BatchCheck_PendingList(AssessmentTypeID INT, UserID INT)
BEGIN
  DECLARE notSelected BOOLEAN DEFAULT FALSE;             -- typed, so the grid's tick column is a True/False one
  SELECT notSelected AS `Select`, i.Reference, s.SupplierName AS Supplier, c.StockCode, i.QuantityReceived, i.DateReceived,
         i.SupplierID AS Lookup_SupplierID, i.StockCodeID AS Lookup_StockCodeID
    FROM tblBatchCheckItem i
    LEFT JOIN tblSupplier s ON s.SupplierID = i.SupplierID
    LEFT JOIN tblStockCode c ON c.StockCodeID = i.StockCodeID
   WHERE i.AssessmentTypeID = AssessmentTypeID
     AND NOT EXISTS (SELECT 1 FROM tblResponse r
                       JOIN tblResponseHeader h ON h.ResponseID = r.ResponseID
                       JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID AND ah.SourceObjectColumn = 'Reference'
                      WHERE r.AssessmentTypeID = i.AssessmentTypeID AND r.Deleted = 0 AND h.Response = i.Reference)
   ORDER BY i.DateReceived, i.BatchCheckItemID;
END//
-- BatchCheckResponse.SetHeadersByDataRow (option 146 BatchCheckResponseHeaderCommand): the header of one pending item's
-- check. It is staged as the user's header being entered (TEMP_ResponseHeader, which the list of checks reads) and
-- returned as the parent header rows clsResponse.SaveResponseHeader_Multi saves on the check.
CREATE OR REPLACE PROCEDURE QRY_BatchCheck_TempHeader(UserID INT, AssessmentTypeID INT, SupplierID INT, StockCodeID INT,
    Reference VARCHAR(100), QuantityReceived INT)
BEGIN
  DELETE FROM TEMP_ResponseHeader WHERE TEMP_ResponseHeader.UserID = UserID;
  INSERT INTO TEMP_ResponseHeader (UserID, AssessmentHeaderID, Header_SourceID, Header_Text)
  SELECT UserID, h.AssessmentHeaderID,
         CASE h.SourceObjectColumn WHEN 'SupplierID' THEN SupplierID WHEN 'StockCodeID' THEN StockCodeID END,
         CASE h.SourceObjectColumn WHEN 'SupplierID' THEN (SELECT s.SupplierName FROM tblSupplier s WHERE s.SupplierID = SupplierID)
                                   WHEN 'StockCodeID' THEN (SELECT c.StockCode FROM tblStockCode c WHERE c.StockCodeID = StockCodeID)
                                   WHEN 'Reference' THEN Reference
                                   WHEN 'QuantityReceived' THEN CAST(QuantityReceived AS CHAR) END
    FROM tblAssessmentHeader h
   WHERE h.AssessmentTypeID = AssessmentTypeID;
  SELECT h.AssessmentHeaderID, h.DataTypeID, h.DataLookupID, h.CustomLookupID, h.Lookup_DataTypeID,
         COALESCE(CAST(t.Header_SourceID AS CHAR), t.Header_Text) AS Response, t.Header_Text AS ResponseText
    FROM tblAssessmentHeader h
    JOIN TEMP_ResponseHeader t ON t.AssessmentHeaderID = h.AssessmentHeaderID AND t.UserID = UserID
   WHERE h.AssessmentTypeID = AssessmentTypeID
   ORDER BY h.HeaderOrder, h.AssessmentHeaderID;
END//
-- clsResponse.GetAssessment_Multi: the header rows of a multi-check type answered per child check (VariableItem), laid
-- out as the multi-check grid's rows.
CREATE OR REPLACE PROCEDURE QRY_AssessmentHeader_VariableList(AssessmentTypeID INT)
BEGIN
  SELECT 'QMS_AssessmentHeader' AS DataSource, h.AssessmentHeaderID AS AssessmentSourceID, h.HeaderOrder AS SortNumber,
         h.HeaderText AS AttributeText, h.DataTypeID, h.DataLookupID, h.CustomLookupID, h.ResponseRequired, h.Lookup_DataTypeID,
         h.ClearForNewCheck, h.AllowEdit, CASE WHEN h.DataTypeID IN (9, 10) THEN 1 ELSE 0 END AS IsCombo
    FROM tblAssessmentHeader h
   WHERE h.AssessmentTypeID = AssessmentTypeID AND h.VariableItem = 1
   ORDER BY h.HeaderOrder, h.AssessmentHeaderID;
END//
-- clsResponse.AddMultiSummaryColumns: the questions of a check summed up over the child checks, and how.
CREATE OR REPLACE PROCEDURE QRY_AssessmentQuestion_GetMultiSampleSummaryID(AssessmentID INT)
BEGIN
  SELECT q.AssessmentQuestionID, q.Multi_SampleSummaryID FROM tblAssessmentQuestion q
   WHERE q.AssessmentID = AssessmentID AND q.Multi_SampleSummaryID IS NOT NULL;
END//
-- clsResponse.GetAssessmentQuestions / GetAssessment_Multi: the questions of a check in order; QuestionLevel is the
-- question's level number (both screens compare it with 2; the multi-check grid's column is an Integer one).
CREATE OR REPLACE PROCEDURE QRY_AssessmentQuestion_List(AssessmentID INT)
BEGIN
  SELECT 'QMS_AssessmentQuestion' AS DataSource, q.AssessmentQuestionID, q.QuestionOrder AS SortNumber, q.QuestionText AS Question,
         q.ParentQuestionID, q.QuestionLevel, q.QuestionLevel AS QuestionLevelID, q.DataTypeID, q.DataLookupID,
         q.CustomLookupID, CAST(NULL AS INT) AS DataLookupDataTypeID,
         CASE WHEN q.DataTypeID IN (9, 10) THEN 1 ELSE 0 END AS IsCombo, q.GuidanceID, q.ShortGuidance,
         CASE WHEN q.HasSamples THEN -1 ELSE 0 END AS HasSamples, q.ResponseRequired, q.ScoreCalculationID, q.Hide,
         CAST(NULL AS CHAR(50)) AS Sys_Question, q.ResponseFormula, q.ScoreFormula, q.Sample_DataTypeID, q.CopyRepeatCheck,
         q.InstrumentID, q.SampleSummaryID, CAST(NULL AS INT) AS LookupAssessmentQuestionID, CAST(NULL AS INT) AS LookupSampleSet,
         q.Acceptable_Numeric_Min, q.Acceptable_Numeric_Max, 0 AS DisplayWarning
    FROM tblAssessmentQuestion q
   WHERE q.AssessmentID = AssessmentID
   ORDER BY q.QuestionOrder, q.AssessmentQuestionID;
END//
-- Saving a check (clsResponse.SaveResponse, SaveResponse_Multi): a new check or its changes; returns its ID and GUID.
-- A child check of a multi-check also keeps its parent's GUID.
CREATE OR REPLACE PROCEDURE SAVE_Response(ResponseID INT, AssessmentID INT, StartDate DATETIME(3), EndDate DATETIME(3), Comments LONGTEXT,
    Recommended_Score DECIMAL(18,4), Recommended_QAFlagID INT, Actual_Score DECIMAL(18,4), Actual_QAFlagID INT, ResponseStatus INT,
    QuantityReceived INT, QuantityChecked INT, QuantityAccepted INT, QuantityRejected INT, QuantityReplaced INT, UserID INT,
    AssessmentTypeID INT, AQCResponseGUID CHAR(36), ParentResponseGUID CHAR(36), RecordStatus INT)
BEGIN
  DECLARE vID INT DEFAULT COALESCE(ResponseID, 0);
  IF vID > 0 AND EXISTS (SELECT 1 FROM tblResponse r WHERE r.ResponseID = vID) THEN
    UPDATE tblResponse r SET r.EndDate = EndDate, r.Comments = Comments, r.Recommended_Score = Recommended_Score,
           r.Recommended_QAFlagID = Recommended_QAFlagID, r.Actual_Score = Actual_Score, r.Actual_QAFlagID = Actual_QAFlagID,
           r.ResponseStatus = ResponseStatus, r.QuantityReceived = QuantityReceived, r.QuantityChecked = QuantityChecked,
           r.QuantityAccepted = QuantityAccepted, r.QuantityRejected = QuantityRejected
     WHERE r.ResponseID = vID;
  ELSE
    INSERT INTO tblResponse (ResponseGUID, AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Comments,
        QuantityReceived, QuantityChecked, QuantityAccepted, QuantityRejected, Recommended_Score, Recommended_QAFlagID, Actual_Score, Actual_QAFlagID,
        ParentResponseGUID)
    VALUES (UUID(), AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, COALESCE(ResponseStatus, 0), Comments,
        QuantityReceived, QuantityChecked, QuantityAccepted, QuantityRejected, Recommended_Score, Recommended_QAFlagID, Actual_Score, Actual_QAFlagID,
        ParentResponseGUID);
    SET vID = LAST_INSERT_ID();
  END IF;
  SELECT r.ResponseID, r.ResponseGUID FROM tblResponse r WHERE r.ResponseID = vID;
END//
DELIMITER ;

-- The batch check type: a multi-check whose child check carries the item's supplier, stock code, reference and quantity
-- (SourceObjectColumn names the pending list's column each header row takes); one check for every stock code.
INSERT INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName, AssessmentFormatID) VALUES (12, 'Arrival Batch Check', 5);
UPDATE tblConfig SET OptionValue = '12' WHERE OptionID = 144 AND OptionValue IS NULL;
INSERT INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder, SourceObjectColumn) VALUES
  (1201, 12, 'Supplier', 9, 1, 1, 'SupplierID'), (1202, 12, 'Stock code', 9, 2, 2, 'StockCodeID'),
  (1203, 12, 'AWB', 1, NULL, 3, 'Reference'), (1204, 12, 'Quantity received', 7, NULL, 4, 'QuantityReceived');
INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, StockCodeID) VALUES (1201, 12, 'Arrival documents check', NULL);
INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder) VALUES
  (1201, 1201, 'Documents match the delivery', 2, 1);

-- Three consignments announced and not yet checked.
INSERT INTO tblBatchCheckItem (AssessmentTypeID, SupplierID, StockCodeID, Reference, QuantityReceived, DateReceived) VALUES
  (12, 2, 1, '176-20000011', 120, NOW(3) - INTERVAL 3 HOUR),
  (12, 1, 2, '176-20000022', 80, NOW(3) - INTERVAL 2 HOUR),
  (12, 2, 1, '176-20000033', 200, NOW(3) - INTERVAL 1 HOUR);
