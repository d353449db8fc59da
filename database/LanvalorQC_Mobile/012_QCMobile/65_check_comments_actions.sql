-- QC Mobile (012) check screen (frmAssessment and frmSamplesDialog, through 011 clsResponse, clsDataLookup, SystemGlobals
-- and clsResponseSample): a question's ready-made comments, what a QA flag means for the check and its QC action, the QC
-- action chosen on the check, and a saved sample deleted.

-- The comments an inspector may pick for a question (its comment cell's list; the comment dialog adds the one picked).
CREATE TABLE IF NOT EXISTS tblQuestionComment (
  QuestionCommentID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentQuestionID INT NOT NULL,
  QuestionComment VARCHAR(500) NOT NULL
);
-- A flag that rejects the lot (an amber check of such a flag asks for the quantity rejected instead of every answer) and
-- the QC action a check takes when the flag is chosen (check types with ShowAction).
ALTER TABLE tblQAFlag ADD COLUMN IF NOT EXISTS IsRejection BOOLEAN NOT NULL DEFAULT 0;
ALTER TABLE tblQAFlag ADD COLUMN IF NOT EXISTS QAActionID INT NULL;

DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_AssessmentQuestion_CommentCombo(AssessmentQuestionID INT)
BEGIN
  SELECT c.QuestionComment FROM tblQuestionComment c WHERE c.AssessmentQuestionID = AssessmentQuestionID ORDER BY c.QuestionCommentID;
END//
CREATE OR REPLACE PROCEDURE QRY_QAFLag_IsRejection(QAFlagID INT)
BEGIN
  SELECT f.IsRejection FROM tblQAFlag f WHERE f.QAFlagID = QAFlagID;
END//
CREATE OR REPLACE PROCEDURE QRY_QAFlag_GetQAAction(QAFlagID INT)
BEGIN
  SELECT f.QAActionID FROM tblQAFlag f WHERE f.QAFlagID = QAFlagID;
END//
-- The QC action chosen on the check as it is saved: recorded, and the check takes it (shown again when it is reopened).
CREATE OR REPLACE PROCEDURE SAVE_ResponseAction_Mobile(ResponseID INT, QAActionID INT, Action_QAFlagID INT, UserID INT)
BEGIN
  DECLARE newId INT;
  INSERT INTO tblResponseAction (ResponseID, QAActionID, Action_QAFlagID, UserID) VALUES (ResponseID, QAActionID, Action_QAFlagID, UserID);
  SET newId = LAST_INSERT_ID();
  UPDATE tblResponse r SET r.QAActionID = QAActionID WHERE r.ResponseID = ResponseID;
  SELECT newId;
END//
CREATE OR REPLACE PROCEDURE UP_ResponseQuestionSample_Delete(ResponseSampleID INT, UserID INT)
BEGIN
  DELETE FROM tblResponseQuestionSample WHERE tblResponseQuestionSample.ResponseSampleID = ResponseSampleID;
END//
DELIMITER ;

-- Red rejects the lot; amber is accepted with a concession, red rejected, by default; the intake check shows its QC action.
UPDATE tblQAFlag SET IsRejection = (QAFlagID = 3), QAActionID = CASE QAFlagID WHEN 2 THEN 2 WHEN 3 THEN 3 END;
UPDATE tblAssessmentType SET ShowAction = 1 WHERE AssessmentTypeID = 1;
INSERT INTO tblQuestionComment (AssessmentQuestionID, QuestionComment) VALUES
  (2, 'Corner boards crushed'), (2, 'Stretch wrap torn'), (2, 'Wet cartons'), (7, 'Mixed sizes in the box');
