-- The QAS specification report (011 clsQASSpecReport, layout QASSpecReport in 011 CommonReports.xml): an assessment's
-- spec as a PDF, made from the same blocks as the specification report (97_specification_report.sql), and the copy of
-- it kept per assessment when QAS specs are kept in the database (option UseFilestreamForQAS = 1): GetSpecReport
-- reads it back, rebuilding it when the assessment changed since; clsActiveAlert.WriteSpecsToTable stores one for each
-- active assessment. An assessment's GUID is the one the spec list (SYNC_OfflineSpec) keys it by.
CREATE TABLE IF NOT EXISTS QAS_Specification (
  AssessmentGUID CHAR(36) NOT NULL PRIMARY KEY,
  SpecReportFileName VARCHAR(260) NULL,
  SpecReportImage LONGBLOB NULL,             -- the spec report (PDF)
  Updated DATETIME(3) NOT NULL DEFAULT NOW(3)
);
DELIMITER //
CREATE OR REPLACE PROCEDURE QAS_RPT_Specification_Assessment(AssessmentID INT)
BEGIN
  CALL RPT_Specification_Assessment(AssessmentID);
END//
CREATE OR REPLACE PROCEDURE QAS_RPT_Specification_TargetSub(AssessmentID INT)
BEGIN
  CALL RPT_Specification_TargetSub(AssessmentID);
END//
CREATE OR REPLACE PROCEDURE QAS_RPT_Specification_HeaderSub(AssessmentID INT)
BEGIN
  CALL RPT_Specification_HeaderSub(AssessmentID);
END//
CREATE OR REPLACE PROCEDURE QAS_RPT_Specification_QuestionSub(AssessmentID INT)
BEGIN
  CALL RPT_Specification_QuestionSub(AssessmentID);
END//
CREATE OR REPLACE PROCEDURE QAS_RPT_Specification_ConstraintSub(AssessmentID INT)
BEGIN
  CALL RPT_Specification_ConstraintSub(AssessmentID);
END//
-- The assessment a spec GUID names.
CREATE OR REPLACE PROCEDURE QRY_Assessment_GetAssessmentID(AssessmentGUID CHAR(36))
BEGIN
  SELECT o.AssessmentID FROM SYNC_OfflineSpec o WHERE o.AssessmentGUID = AssessmentGUID;
END//
-- The spec report kept for an assessment and when it was made.
CREATE OR REPLACE PROCEDURE QRY_QAS_Specification_GetImage(AssessmentGUID CHAR(36))
BEGIN
  SELECT s.AssessmentGUID, s.SpecReportFileName, s.SpecReportImage, s.Updated
    FROM QAS_Specification s WHERE s.AssessmentGUID = AssessmentGUID;
END//
-- Keeps an assessment's spec report, replacing the one kept before.
CREATE OR REPLACE PROCEDURE SAVE_QAS_Specification(AssessmentGUID CHAR(36), SpecReportFileName VARCHAR(260), SpecReportImage LONGBLOB)
BEGIN
  INSERT INTO QAS_Specification (AssessmentGUID, SpecReportFileName, SpecReportImage, Updated)
  VALUES (AssessmentGUID, SpecReportFileName, SpecReportImage, NOW(3))
  ON DUPLICATE KEY UPDATE SpecReportFileName = VALUES(SpecReportFileName), SpecReportImage = VALUES(SpecReportImage), Updated = NOW(3);
END//
-- The active assessments (active and in status Active, 3) with a spec GUID: those whose spec is kept.
CREATE OR REPLACE PROCEDURE QRY_Assessment_ActiveQAS()
BEGIN
  SELECT a.AssessmentID, o.AssessmentGUID AS GUID
    FROM tblAssessment a JOIN SYNC_OfflineSpec o ON o.AssessmentID = a.AssessmentID
   WHERE a.Active AND a.AssessmentStatusID = 3
   ORDER BY a.AssessmentID;
END//
-- 011 clsLookupAdmin.GetNamedLookupItems (the spec's flag headings): the items of the custom lookup with that name.
CREATE OR REPLACE PROCEDURE QRY_CustomLookupItem_NamedList(SysLookupName VARCHAR(100))
BEGIN
  SELECT i.CustomLookupItemID, i.LookupText, i.QAFlagID FROM tblCustomLookupItem i
    JOIN tblCustomLookup l ON l.CustomLookupID = i.CustomLookupID WHERE l.SysLookupName = SysLookupName ORDER BY i.ItemOrder;
END//
DELIMITER ;
