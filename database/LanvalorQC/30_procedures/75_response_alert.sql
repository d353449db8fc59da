-- The alert e-mail of a completed check (011 clsResponse.ResponseAlert, called when QC Mobile completes a check and by
-- the alert engine): the check, its flagged answers, who is told (the groups of the immediate alert set-ups,
-- tblNotificationSetup Frequency 1 = clsActiveAlert.eAlertPeriod.Immediate, of its type/assessment/flag), its
-- supplier's contact, and its attachments (a file kept in Lanvalor Storage has only its LanvalorStorageId; the alert
-- fetches it from there). No alert template is kept here: Subject, MessageBody and MessageFooter are NULL and the
-- alert builds its default text.
-- Whether a supplier takes the immediate supplier alert (option 2 AlertSupplierImmediate decides when).
ALTER TABLE tblSupplier ADD COLUMN IF NOT EXISTS ImmediateSupplierReport BOOLEAN NOT NULL DEFAULT 0;

DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_Response_Alert(ResponseID INT)
BEGIN
  DECLARE supId INT;
  SELECT MIN(h.SourceID) INTO supId FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
   WHERE h.ResponseID = ResponseID AND ah.DataLookupID = 1;
  -- The check, once per header answer (once with NULL header columns when it has none); the override is the flag of
  -- its latest QC action.
  SELECT r.ResponseID, r.AssessmentTypeID, t.AssessmentTypeName AS AssessmentType, a.AssessmentName, r.StartDate, r.EndDate,
         r.Actual_Score, r.Actual_QAFlagID AS QAFlagID, f.QAFlag, ra.Action_QAFlagID AS QAFlagID_Override, fo.QAFlag AS QAFlag_Override,
         r.QuantityReceived, r.QuantityChecked, r.QuantityAccepted, r.QuantityRejected, r.Comments,
         qa.QAAction, CAST(NULL AS CHAR(50)) AS ActionCode, ra.Comments AS ActionComments,
         (SELECT s.ImmediateSupplierReport FROM tblSupplier s WHERE s.SupplierID = supId) AS ImmediateSupplierReport,
         (SELECT COUNT(*) FROM tblAttachment t1 WHERE t1.AttachmentSourceID = 1 AND t1.SourceObjectID = r.ResponseID AND t1.Deleted = 0) AS NumAttachments,
         CAST(NULL AS CHAR(1000)) AS Subject, CAST(NULL AS CHAR(4000)) AS MessageBody, CAST(NULL AS CHAR(4000)) AS MessageFooter,
         h.AssessmentHeaderID, ah.HeaderText,
         COALESCE(h.Response, CAST(CAST(h.Header_Numeric AS DOUBLE) AS CHAR), DATE_FORMAT(h.Header_Date, '%d/%m/%Y')) AS ResponseText
    FROM tblResponse r JOIN tblAssessmentType t ON t.AssessmentTypeID = r.AssessmentTypeID
    LEFT JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID LEFT JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID
    LEFT JOIN tblQAAction qa ON qa.QAActionID = r.QAActionID
    LEFT JOIN tblResponseAction ra ON ra.ResponseActionID = (SELECT MAX(x.ResponseActionID) FROM tblResponseAction x WHERE x.ResponseID = r.ResponseID)
    LEFT JOIN tblQAFlag fo ON fo.QAFlagID = ra.Action_QAFlagID
    LEFT JOIN tblResponseHeader h ON h.ResponseID = r.ResponseID LEFT JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
   WHERE r.ResponseID = ResponseID AND r.Deleted = 0
   ORDER BY ah.HeaderOrder, h.AssessmentHeaderID;
  -- Its answers flagged amber (2) or red (3).
  SELECT q.QuestionText AS Question,
         COALESCE(rq.Response, CAST(CAST(rq.Response_Numeric AS DOUBLE) AS CHAR), CASE rq.Response_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) AS Response_Text,
         rq.QAFlagID, rq.QuestionComment AS QuestionComments
    FROM tblResponseQuestion rq JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
   WHERE rq.ResponseID = ResponseID AND rq.QAFlagID IN (2, 3)
   ORDER BY q.QuestionOrder, q.AssessmentQuestionID;
  -- Who is told: members of the groups of the active immediate set-ups matching its type, assessment and flag.
  SELECT u.FullName, u.Email AS EMail
    FROM tblResponse r JOIN tblNotificationSetup n ON n.Frequency = 1 AND n.Active = 1
         AND (n.AssessmentTypeID IS NULL OR n.AssessmentTypeID = r.AssessmentTypeID)
         AND (n.AssessmentID IS NULL OR n.AssessmentID = r.AssessmentID)
         AND (n.QAFlagID IS NULL OR n.QAFlagID = r.Actual_QAFlagID)
    JOIN tblNotificationGroupUser g ON g.NotificationGroupID = n.NotificationGroupID JOIN tblUser u ON u.UserID = g.UserID
   WHERE r.ResponseID = ResponseID AND u.Email IS NOT NULL AND u.LeftCompany = 0 AND u.Deleted = 0
   GROUP BY u.UserID, u.FullName, u.Email ORDER BY u.UserID;
  -- The supplier of its supplier header.
  SELECT s.SupplierName, s.Email AS EMail FROM tblSupplier s WHERE s.SupplierID = supId AND s.Email IS NOT NULL;
  -- Its attachments.
  SELECT t.AttachmentID, t.AttachmentTitle, t.AttachmentFileName, t.Attachment, t.LanvalorStorageId
    FROM tblAttachment t WHERE t.AttachmentSourceID = 1 AND t.SourceObjectID = ResponseID AND t.Deleted = 0
   ORDER BY t.AttachmentID;
END//
-- The check's alert has gone.
CREATE OR REPLACE PROCEDURE UP_Response_NotificationSent(ResponseID INT)
BEGIN
  UPDATE tblResponse r SET r.NotificationSent = 1 WHERE r.ResponseID = ResponseID;
END//
DELIMITER ;
