-- The specification report (011 clsSpecificationReport, layout SpecificationReport in 011 CommonReports.xml): the spec of
-- one assessment (check), as QC Mobile's Specification tab builds it on the device when specs are not synced (storage
-- mode 0): the assessment, its target (the product it checks), the header rows of its type, its questions with their
-- acceptable limits, samples and guidance, and the limits that flag an answer, a sample or the whole check's score.
-- The question, limit and guidance tables are QC Mobile's (LanvalorQC_Mobile/012_QCMobile); numbers show without
-- trailing zeros (CAST AS DOUBLE, as 80_response_report.sql does).
DELIMITER //
CREATE OR REPLACE PROCEDURE RPT_Specification_Assessment(AssessmentID INT)
BEGIN
  SELECT a.AssessmentID, a.AssessmentName, a.Version, t.AssessmentTypeName AS AssessmentType,
         sc.StockCode, sc.StockCodeDescription AS Product, g.GuidanceDesc, g.GuidanceString AS Guidance
    FROM tblAssessment a JOIN tblAssessmentType t ON t.AssessmentTypeID = a.AssessmentTypeID
    LEFT JOIN tblStockCode sc ON sc.StockCodeID = a.StockCodeID
    LEFT JOIN tblGuidance g ON g.GuidanceID = a.GuidanceID
   WHERE a.AssessmentID = AssessmentID;
END//
-- What the assessment is for: the product (stock code) it checks.
CREATE OR REPLACE PROCEDURE RPT_Specification_TargetSub(AssessmentID INT)
BEGIN
  SELECT a.AssessmentID, 'Stock code' AS TargetType, sc.StockCode AS TargetCode, sc.StockCodeDescription AS TargetDescription
    FROM tblAssessment a JOIN tblStockCode sc ON sc.StockCodeID = a.StockCodeID
   WHERE a.AssessmentID = AssessmentID;
END//
-- The header rows of the assessment's type, as the check screen asks them.
CREATE OR REPLACE PROCEDURE RPT_Specification_HeaderSub(AssessmentID INT)
BEGIN
  SELECT h.AssessmentHeaderID, h.HeaderOrder, h.HeaderText,
         ELT(h.DataTypeID, 'Text', 'Yes/No', 'Date', 'Date and time', 'Time', 'Long text', 'Whole number', 'Decimal',
             'System lookup', 'Custom lookup', 'Image', 'Sample lookup') AS DataType,
         l.DataLookupName AS LookupName, IF(h.ResponseRequired, 'Yes', 'No') AS Required
    FROM tblAssessment a JOIN tblAssessmentHeader h ON h.AssessmentTypeID = a.AssessmentTypeID
    LEFT JOIN tblDataLookup l ON l.DataLookupID = h.DataLookupID
   WHERE a.AssessmentID = AssessmentID
   ORDER BY h.HeaderOrder, h.AssessmentHeaderID;
END//
-- The questions in check order: the answer's type and acceptable limits, the samples asked for (how many, how they are
-- summed up, the instrument that reads them), whether an answer is required, the formulas (clsSpecificationReport turns
-- them into the user's form) and the guidance.
CREATE OR REPLACE PROCEDURE RPT_Specification_QuestionSub(AssessmentID INT)
BEGIN
  SELECT q.AssessmentQuestionID, q.QuestionOrder, q.QuestionText AS Question, l.QuestionLevelName AS QuestionLevel,
         ELT(q.DataTypeID, 'Text', 'Yes/No', 'Date', 'Date and time', 'Time', 'Long text', 'Whole number', 'Decimal',
             'System lookup', 'Custom lookup', 'Image', 'Sample lookup') AS DataType,
         CASE WHEN q.Acceptable_Numeric_Min IS NOT NULL AND q.Acceptable_Numeric_Max IS NOT NULL
                THEN CONCAT(CAST(q.Acceptable_Numeric_Min AS DOUBLE), ' to ', CAST(q.Acceptable_Numeric_Max AS DOUBLE))
              WHEN q.Acceptable_Numeric_Min IS NOT NULL THEN CONCAT('at least ', CAST(q.Acceptable_Numeric_Min AS DOUBLE))
              WHEN q.Acceptable_Numeric_Max IS NOT NULL THEN CONCAT('up to ', CAST(q.Acceptable_Numeric_Max AS DOUBLE)) END AS AcceptableLimits,
         IF(q.HasSamples, CONCAT_WS(', ', CONCAT(COALESCE(q.MinSampleCount, 1), ' sample(s)'), ss.SampleSummaryName, i.InstrumentName), NULL) AS Samples,
         IF(q.ResponseRequired, 'Yes', 'No') AS Required, q.ResponseFormula, q.ScoreFormula,
         q.ShortGuidance, g.GuidanceString AS Guidance
    FROM tblAssessmentQuestion q LEFT JOIN tblQuestionLevel l ON l.QuestionLevelID = q.QuestionLevel
    LEFT JOIN tblSampleSummary ss ON ss.SampleSummaryID = q.SampleSummaryID
    LEFT JOIN tblInstrument i ON i.InstrumentID = q.InstrumentID
    LEFT JOIN tblGuidance g ON g.GuidanceID = q.GuidanceID
   WHERE q.AssessmentID = AssessmentID
   ORDER BY q.QuestionOrder, q.AssessmentQuestionID;
END//
-- The limits that flag: each question's answer limits (the flag and score an answer within them takes, its guidance and
-- the corrective action it raises), each question's sample limits, then the bands of the whole check's score.
CREATE OR REPLACE PROCEDURE RPT_Specification_ConstraintSub(AssessmentID INT)
BEGIN
  SELECT q.AssessmentQuestionID, q.QuestionOrder, q.QuestionText AS Question, 'Answer' AS ConstraintType, c.ConstraintOrder,
         CASE WHEN c.Constraint_Boolean IS NOT NULL THEN IF(c.Constraint_Boolean, 'Yes', 'No')
              WHEN c.Constraint_Numeric_Min IS NOT NULL AND c.Constraint_Numeric_Max IS NOT NULL
                THEN CONCAT(CAST(c.Constraint_Numeric_Min AS DOUBLE), ' to ', CAST(c.Constraint_Numeric_Max AS DOUBLE))
              WHEN c.Constraint_Numeric_Min IS NOT NULL THEN CONCAT('at least ', CAST(c.Constraint_Numeric_Min AS DOUBLE))
              WHEN c.Constraint_Numeric_Max IS NOT NULL THEN CONCAT('up to ', CAST(c.Constraint_Numeric_Max AS DOUBLE))
              WHEN c.Constraint_Text IS NOT NULL
                THEN IF(COALESCE(c.Constraint_Text_LeftChars, 0) > 0, CONCAT('starts with ', LEFT(c.Constraint_Text, c.Constraint_Text_LeftChars)), c.Constraint_Text)
              WHEN c.Constraint_Date_TypeID IS NOT NULL
                THEN CONCAT(COALESCE(c.Constraint_Date_MinValue, ''), ' to ', COALESCE(c.Constraint_Date_MaxValue, ''),
                            IF(c.Constraint_Date_TypeID = 1, ' days from the check', ' days from the header date'))
              WHEN c.Constraint_Formula_Min IS NOT NULL OR c.Constraint_Formula_Max IS NOT NULL
                THEN CONCAT_WS(' to ', c.Constraint_Formula_Min, c.Constraint_Formula_Max) END AS Limits,
         f.QAFlag, CAST(c.Score AS DOUBLE) AS Score, c.ShortGuidance, g.GuidanceString AS Guidance, cat.CorrectiveActionType
    FROM tblAssessmentQuestion q JOIN tblAssessmentQuestionConstraint c ON c.AssessmentQuestionID = q.AssessmentQuestionID
    LEFT JOIN tblQAFlag f ON f.QAFlagID = c.QAFlagID
    LEFT JOIN tblGuidance g ON g.GuidanceID = c.GuidanceID
    LEFT JOIN tblCorrectiveActionType cat ON cat.CorrectiveActionTypeID = c.CorrectiveActionTypeID
   WHERE q.AssessmentID = AssessmentID
  UNION ALL
  SELECT q.AssessmentQuestionID, q.QuestionOrder, q.QuestionText, 'Sample', c.ConstraintOrder,
         CASE WHEN c.SampleConstraint_Boolean IS NOT NULL THEN IF(c.SampleConstraint_Boolean, 'Yes', 'No')
              WHEN c.SampleConstraint_Numeric_Min IS NOT NULL AND c.SampleConstraint_Numeric_Max IS NOT NULL
                THEN CONCAT(CAST(c.SampleConstraint_Numeric_Min AS DOUBLE), ' to ', CAST(c.SampleConstraint_Numeric_Max AS DOUBLE))
              WHEN c.SampleConstraint_Numeric_Min IS NOT NULL THEN CONCAT('at least ', CAST(c.SampleConstraint_Numeric_Min AS DOUBLE))
              WHEN c.SampleConstraint_Numeric_Max IS NOT NULL THEN CONCAT('up to ', CAST(c.SampleConstraint_Numeric_Max AS DOUBLE))
              ELSE CONCAT_WS(' to ', c.SampleConstraint_Formula_Min, c.SampleConstraint_Formula_Max) END,
         f.QAFlag, NULL, NULL, NULL, NULL
    FROM tblAssessmentQuestion q JOIN tblAssessmentSampleConstraint c ON c.AssessmentQuestionID = q.AssessmentQuestionID
    LEFT JOIN tblQAFlag f ON f.QAFlagID = c.QAFlagID
   WHERE q.AssessmentID = AssessmentID
  UNION ALL
  SELECT NULL, 2147483647, 'Check score', 'Check score', c.Constraint_Score_Min,
         CASE WHEN c.Constraint_Score_Max IS NULL THEN CONCAT('at least ', CAST(c.Constraint_Score_Min AS DOUBLE))
              ELSE CONCAT(CAST(COALESCE(c.Constraint_Score_Min, 0) AS DOUBLE), ' to ', CAST(c.Constraint_Score_Max AS DOUBLE)) END,
         f.QAFlag, NULL, NULL, NULL, cat.CorrectiveActionType
    FROM tblAssessmentConstraint c LEFT JOIN tblQAFlag f ON f.QAFlagID = c.QAFlagID
    LEFT JOIN tblCorrectiveActionType cat ON cat.CorrectiveActionTypeID = c.CorrectiveActionTypeID
   WHERE c.AssessmentID = AssessmentID
   ORDER BY QuestionOrder, AssessmentQuestionID, ConstraintType, ConstraintOrder;
END//
DELIMITER ;
