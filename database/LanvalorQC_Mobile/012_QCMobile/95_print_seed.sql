-- A check's profile reports in QC Mobile (012 frmAssessment): the supplier look-up's profile button (option 194
-- SupplierList) needs only the intake check's supplier header; the product profile button sits on a header of system
-- look-up 22 (011 eSysLookupTable.ProductProfile), whose key the report (clsProductProfileReport, reporting on the
-- stock code: eReportOn.ReworkReject) takes as the stock code to profile, so the look-up lists the stock codes.
-- The report procedures are the QC ones (000_qc, 30_procedures/85_profile_reports.sql).
INSERT INTO tblDataLookup (DataLookupID, DataLookupName, SourceCommand) VALUES (22, 'Product profile', 'QRY_DataLookup_StockCode');

-- A product intake check whose header names the product whose profile the inspector may preview.
INSERT INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName, AssessmentFormatID) VALUES (21, 'Product Intake Check', 0);
INSERT INTO tblMenu (MenuID, AppID, ParentID, ResourceID, MenuTitle, MenuAction, MenuOrder, AssessmentTypeID) VALUES
  (303, 2, 300, NULL, 'Product Intake Check', 'Lanvalor.QC.Mobile.exe;frmAssessment;True;AssessmentTypeID=21', 3, 21);
INSERT INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder, SourceObjectColumn) VALUES
  (2101, 21, 'Supplier', 9, 1, 1, 'SupplierID'), (2102, 21, 'Stock code', 9, 2, 2, 'StockCodeID'),
  (2103, 21, 'Product profile', 9, 22, 3, NULL);
INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, StockCodeID) VALUES (2101, 21, 'Product arrival check', NULL);
-- Its question must be answered (ResponseRequired): a check left without it is refused.
INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder, ResponseRequired) VALUES
  (2101, 2101, 'Packaging intact', 2, 1, 1);

-- Choosing a header look-up (the supplier, before its profile button is pressed) asks which other header look-ups it
-- refreshes (011 clsResponse.GetAssessmentHeaderTriggers, frmAssessment.TriggerLookup), and a look-up with parameters
-- which header columns may feed them (GetAssessmentHeaderSourceTriggers). The cascades a check type sets up: none here.
CREATE TABLE IF NOT EXISTS tblDataLookupTrigger (
  DataLookupID INT NOT NULL,                    -- the look-up answered
  AssessmentTypeID INT NULL,                    -- NULL: every check type
  DataLookupID_Update INT NOT NULL,             -- the header look-up refreshed from it
  SourceObjectColumn VARCHAR(100) NOT NULL      -- the parameter (header column) of the refreshed look-up it feeds
);
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_DataLookupTrigger_GetTriggers(DataLookupID INT, AssessmentTypeID INT)
BEGIN
  SELECT t.SourceObjectColumn, t.DataLookupID, t.DataLookupID_Update FROM tblDataLookupTrigger t
   WHERE t.DataLookupID = DataLookupID AND (t.AssessmentTypeID IS NULL OR t.AssessmentTypeID = AssessmentTypeID);
END//
-- Column 0 the header column, column 2 the look-up it answers (frmAssessment.AssessmentHeaderSourceTriggers).
CREATE OR REPLACE PROCEDURE QRY_DataLookupTrigger_GetTriggerSources()
BEGIN
  SELECT DISTINCT t.SourceObjectColumn, t.DataLookupID_Update, t.DataLookupID FROM tblDataLookupTrigger t;
END//
DELIMITER ;
