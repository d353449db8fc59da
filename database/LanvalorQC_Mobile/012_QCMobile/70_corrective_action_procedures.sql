-- QC Mobile (012) corrective actions raised from a check's answers (frmAssessment VerifyRowConstraints).
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_AssessmentTypeCAType_List(UserID INT)
BEGIN
  SELECT c.AssessmentTypeCATypeID, c.AssessmentTypeID, c.Question_QAFlagID, c.CorrectiveActionTypeID, t.CorrectiveActionType, c.Hide
    FROM tblAssessmentTypeCAType c JOIN tblCorrectiveActionType t ON t.CorrectiveActionTypeID = c.CorrectiveActionTypeID
   WHERE c.Hide = 0 ORDER BY c.AssessmentTypeID, c.Question_QAFlagID;
END//
DELIMITER ;
