-- The sample report (clsSampleReport, frmPrintSampleReport): the samples taken for the chosen questions (the user's
-- TEMP_Selected: SelectedID = AssessmentQuestionID, SelectedText = their order) in the checks of a type (or one
-- assessment) in the period; RPT_SampleReport_FillResponses puts those checks in TEMP_SelectedItem.
DELIMITER //
-- The assessments of a type (frmPrintSampleReport's list; with ExcludeUnusedAssessments only those checked in the period).
CREATE OR REPLACE PROCEDURE QRY_Assessment_AdminComboAll(AssessmentTypeID INT, ExcludeUnusedAssessments BOOLEAN, DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  SELECT a.AssessmentID, CONCAT(a.AssessmentName, ' v', a.Version) AS AssessmentName FROM tblAssessment a
   WHERE a.AssessmentTypeID = AssessmentTypeID
     AND (NOT COALESCE(ExcludeUnusedAssessments, 0) OR EXISTS (SELECT 1 FROM tblResponse r WHERE r.AssessmentID = a.AssessmentID
          AND r.EndDate BETWEEN COALESCE(DateFrom, '1900-01-01') AND COALESCE(DateTo, '2100-01-01')))
   ORDER BY a.AssessmentName, a.Version;
END//
-- The questions that take samples, of one assessment (or all of the type with AssessmentID 0).
CREATE OR REPLACE PROCEDURE QRY_QuestionPool_AllowSampleCombo(AssessmentTypeID INT, AssessmentID INT)
BEGIN
  SELECT q.AssessmentQuestionID AS QuestionID, q.QuestionText AS Question
    FROM tblAssessmentQuestion q JOIN tblAssessment a ON a.AssessmentID = q.AssessmentID
   WHERE q.HasSamples = 1 AND a.AssessmentTypeID = AssessmentTypeID AND (COALESCE(AssessmentID, 0) = 0 OR a.AssessmentID = AssessmentID)
   ORDER BY q.QuestionOrder, q.QuestionText;
END//
CREATE OR REPLACE PROCEDURE RPT_SampleReport_FillResponses(UserID INT, AssessmentID INT, DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  DELETE FROM TEMP_SelectedItem WHERE TEMP_SelectedItem.UserID = UserID AND TEMP_SelectedItem.TransactionID IS NULL;
  INSERT INTO TEMP_SelectedItem (UserID, SelectedID, SelectedText)
  SELECT DISTINCT UserID, r.ResponseID, NULL
    FROM tblResponse r JOIN tblResponseQuestionSample s ON s.ResponseID = r.ResponseID
    JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = s.AssessmentQuestionID
   WHERE r.Deleted = 0 AND r.EndDate BETWEEN DateFrom AND DateTo AND (COALESCE(AssessmentID, 0) = 0 OR r.AssessmentID = AssessmentID);
END//
CREATE OR REPLACE PROCEDURE RPT_SampleReport(DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT, AssessmentTypeID INT)
BEGIN
  SELECT q.QuestionText AS Question, r.ResponseID, r.EndDate, a.AssessmentName, s.SampleNo,
         COALESCE(CAST(s.Sample_Numeric AS CHAR), CASE s.Sample_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) AS SampleValue, f.QAFlag
    FROM TEMP_SelectedItem ti JOIN tblResponse r ON r.ResponseID = ti.SelectedID
    JOIN tblResponseQuestionSample s ON s.ResponseID = r.ResponseID
    JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = s.AssessmentQuestionID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = s.AssessmentQuestionID
    LEFT JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID LEFT JOIN tblQAFlag f ON f.QAFlagID = s.Recommended_QAFlagID
   WHERE ti.UserID = UserID AND ti.TransactionID IS NULL AND r.AssessmentTypeID = AssessmentTypeID
   ORDER BY CAST(ts.SelectedText AS INT), r.EndDate, r.ResponseID, s.SampleNo;
END//
DELIMITER ;
