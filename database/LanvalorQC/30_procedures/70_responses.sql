-- QC overrides (frmResponseAction with clsResponse and clsDataLookup), the question view (frmViewResponseDetail) and
-- the alert engine's assessment expiry (clsActiveAlert.AutoExpireAssessments, clsAssessmentAdmin).
DELIMITER //

-- Look-ups: the actions offered (for checks of a flag, or all with 0), their reasons and the QA flags.
CREATE OR REPLACE PROCEDURE QRY_QAAction_Combo(QAFlagID INT, UserID INT)
BEGIN
  SELECT a.QAActionID, a.QAAction FROM tblQAAction a
   WHERE a.Deleted = 0 AND (COALESCE(QAFlagID, 0) = 0 OR a.QAFlagID IS NULL OR a.QAFlagID = QAFlagID)
   ORDER BY a.QAActionID;
END//
CREATE OR REPLACE PROCEDURE QRY_QAActionReason_Combo()
BEGIN
  SELECT r.QAActionReasonID, r.QAActionReason FROM tblQAActionReason r WHERE r.Deleted = 0 ORDER BY r.QAActionReason;
END//
CREATE OR REPLACE PROCEDURE QRY_QAFlag_Combo(UserID INT)
BEGIN
  SELECT f.QAFlagID, f.QAFlag FROM tblQAFlag f WHERE f.QAFlagID > 0 ORDER BY f.QAFlagID;
END//
-- The colours a QA flag is shown in (SystemGlobals.QAFlagColour): its colour, and white text on a coloured flag.
CREATE OR REPLACE PROCEDURE QRY_QAFlag_GetQAFlagBackColour(QAFlagID INT)
BEGIN
  SELECT COALESCE(f.Colour, '') FROM tblQAFlag f WHERE f.QAFlagID = QAFlagID;
END//
CREATE OR REPLACE PROCEDURE QRY_QAFlag_GetQAFlagForeColour(QAFlagID INT)
BEGIN
  SELECT CASE WHEN f.Colour IS NULL THEN '' ELSE 'White' END FROM tblQAFlag f WHERE f.QAFlagID = QAFlagID;
END//
CREATE OR REPLACE PROCEDURE QRY_QAAction_GetQAFlagID(QAActionID INT)
BEGIN
  SELECT a.Default_QAFlagID FROM tblQAAction a WHERE a.QAActionID = QAActionID;
END//
CREATE OR REPLACE PROCEDURE QRY_QAAction_GetNotifySelection(QAActionID INT)
BEGIN
  SELECT a.NotifySupplier, a.NotifyAssessor, a.NotifyGroup FROM tblQAAction a WHERE a.QAActionID = QAActionID;
END//

-- One check with its quantities, last QC action and whether its notification went.
CREATE OR REPLACE PROCEDURE QRY_Response_GetResponse(ResponseID INT)
BEGIN
  SELECT r.ResponseID, r.AssessmentID, r.AssessmentTypeID, r.UserID, r.StartDate, r.EndDate, r.ResponseStatus, r.Comments,
         r.QuantityReceived, r.QuantityChecked, r.QuantityAccepted, r.QuantityRejected, r.QuantityReplaced,
         r.Recommended_Score, r.Recommended_QAFlagID, r.Actual_Score, r.Actual_QAFlagID, r.QAActionID, r.NotificationSent, r.Hidden
    FROM tblResponse r WHERE r.ResponseID = ResponseID;
END//
-- The check's answer to the header row that looks up the given system look-up (1 supplier): its ID and text.
CREATE OR REPLACE PROCEDURE QRY_ResponseHeader_DataLookupResponse(ResponseID INT, DataLookupID INT)
BEGIN
  SELECT h.ResponseHeaderID, ah.AssessmentHeaderID, ah.HeaderText, h.SourceID AS Header_SourceID, h.Response AS Header_Text
    FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
   WHERE h.ResponseID = ResponseID AND ah.DataLookupID = DataLookupID
   ORDER BY ah.HeaderOrder, ah.AssessmentHeaderID;
END//

-- Footer rows of a check type, and a check's footer answers (clsResponse.GetAssessmentFooter).
CREATE OR REPLACE PROCEDURE QRY_AssessmentFooter_List(AssessmentTypeID INT, AssessmentID INT)
BEGIN
  SELECT f.AssessmentFooterID, f.FooterText, f.DataTypeID, f.DataLookupID, f.CustomLookupID, CAST(NULL AS INT) AS Lookup_DataTypeID,
         CAST(NULL AS CHAR(100)) AS SourceObjectColumn, f.ResponseRequired, FALSE AS ClearForNewCheck,
         CASE WHEN f.DataTypeID IN (9, 10) THEN TRUE ELSE FALSE END AS IsCombo, FALSE AS AllowMultiSelect
    FROM tblAssessmentFooter f WHERE f.AssessmentTypeID = AssessmentTypeID ORDER BY f.FooterOrder, f.AssessmentFooterID;
END//
CREATE OR REPLACE PROCEDURE QRY_ResponseFooter_List(ResponseID INT)
BEGIN
  SELECT f.ResponseFooterID, f.AssessmentFooterID, f.Footer_Boolean, f.Footer_Date, f.Footer_Numeric,
         f.SourceID AS Footer_SourceID, f.Response AS Footer_Text
    FROM tblResponseFooter f WHERE f.ResponseID = ResponseID;
END//
-- Multi-select footer answers: none are kept (no footer allows several answers).
CREATE OR REPLACE PROCEDURE QRY_ResponseFooterMulti_ResponseList(ResponseID INT)
BEGIN
  SELECT f.ResponseFooterID, f.AssessmentFooterID, f.SourceID FROM tblResponseFooter f WHERE f.ResponseID = ResponseID AND 1 = 0;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_QCActionAction(AssessmentTypeID INT)
BEGIN
  SELECT t.QCActionActionType, t.QCActionAction, FALSE AS QCActionSuppressMsg FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//

-- A QC action on a check: recorded, the check takes the action and (when given) its overriding QA flag, and the chosen
-- people are told by e-mail (the check's assessor, the group's members, the supplier of its supplier header).
CREATE OR REPLACE PROCEDURE SAVE_ResponseAction(ResponseID INT, QAActionID INT, Comments LONGTEXT, Action_QAFlagID INT,
    QAActionReasonID INT, UserID INT, NotificationGroupID INT, NotifySupplier BOOLEAN, NotifyAssessor BOOLEAN)
BEGIN
  DECLARE newId INT;
  DECLARE sendTo LONGTEXT;
  DECLARE subj VARCHAR(1000);
  INSERT INTO tblResponseAction (ResponseID, QAActionID, Comments, Action_QAFlagID, QAActionReasonID, NotificationGroupID,
                                 NotifySupplier, NotifyAssessor, UserID)
  VALUES (ResponseID, QAActionID, Comments, Action_QAFlagID, QAActionReasonID, NotificationGroupID,
          COALESCE(NotifySupplier, 0), COALESCE(NotifyAssessor, 0), UserID);
  SET newId = LAST_INSERT_ID();
  UPDATE tblResponse r SET r.QAActionID = QAActionID, r.Actual_QAFlagID = COALESCE(Action_QAFlagID, r.Actual_QAFlagID)
   WHERE r.ResponseID = ResponseID;
  SELECT CONCAT_WS(',',
           (SELECT u.Email FROM tblResponse r JOIN tblUser u ON u.UserID = r.UserID WHERE r.ResponseID = ResponseID AND NotifyAssessor),
           (SELECT GROUP_CONCAT(u.Email SEPARATOR ',') FROM tblNotificationGroupUser g JOIN tblUser u ON u.UserID = g.UserID
             WHERE g.NotificationGroupID = NotificationGroupID AND u.Email IS NOT NULL),
           (SELECT MIN(s.Email) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
              JOIN tblSupplier s ON s.SupplierID = h.SourceID WHERE h.ResponseID = ResponseID AND ah.DataLookupID = 1 AND NotifySupplier))
    INTO sendTo;
  IF sendTo <> '' THEN
    SELECT CONCAT('QC Action: ', a.QAAction, ' - ', t.AssessmentTypeName, ' check ', r.ResponseID) INTO subj
      FROM tblResponse r JOIN tblQAAction a ON a.QAActionID = QAActionID JOIN tblAssessmentType t ON t.AssessmentTypeID = r.AssessmentTypeID
     WHERE r.ResponseID = ResponseID;
    INSERT INTO tblNotification (SendTo, Subject, MessageBody)
    VALUES (sendTo, subj, CONCAT(subj, '\r\nQA flag: ', COALESCE((SELECT f.QAFlag FROM tblQAFlag f WHERE f.QAFlagID = Action_QAFlagID), '(unchanged)'),
                                 '\r\nComments: ', COALESCE(Comments, '')));
    UPDATE tblResponse r SET r.NotificationSent = 1 WHERE r.ResponseID = ResponseID;
  END IF;
  SELECT newId AS ResponseActionID;
END//
CREATE OR REPLACE PROCEDURE UP_Response_Quantity(ResponseID INT, QuantityReceived INT, QuantityChecked INT, QuantityAccepted INT,
    QuantityRejected INT, QuantityReplaced INT)
BEGIN
  UPDATE tblResponse r SET r.QuantityReceived = QuantityReceived, r.QuantityChecked = QuantityChecked, r.QuantityAccepted = QuantityAccepted,
         r.QuantityRejected = QuantityRejected, r.QuantityReplaced = QuantityReplaced
   WHERE r.ResponseID = ResponseID;
END//
-- Voiding a check: reopened for the assessor to redo (incomplete again), or hidden from the lists.
CREATE OR REPLACE PROCEDURE UP_Response_Open(ResponseID INT)
BEGIN
  UPDATE tblResponse r SET r.ResponseStatus = 0, r.EndDate = NULL WHERE r.ResponseID = ResponseID;
END//
CREATE OR REPLACE PROCEDURE UP_Response_Hide(ResponseID INT)
BEGIN
  UPDATE tblResponse r SET r.Hidden = 1 WHERE r.ResponseID = ResponseID;
END//

-- Question answers of the checks of a type in a period (frmViewResponseDetail), each with its own and the check's flag.
CREATE OR REPLACE PROCEDURE QRY_ResponseQuestion_PreviousList(AssessmentTypeID INT, DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT)
BEGIN
  SELECT r.ResponseID, r.EndDate, u.FullName AS `User`, a.AssessmentName, q.QuestionText AS Question,
         COALESCE(rq.Response, CAST(CAST(rq.Response_Numeric AS DOUBLE) AS CHAR), CASE rq.Response_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) AS Response,
         rq.QuestionComment AS Comments, rq.QAFlagID AS Question_QAFlagID, qf.QAFlag AS Question_QAFlag,
         r.Actual_QAFlagID, af.QAFlag AS Overall_QAFlag
    FROM tblResponse r JOIN tblResponseQuestion rq ON rq.ResponseID = r.ResponseID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
    LEFT JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID LEFT JOIN tblUser u ON u.UserID = r.UserID
    LEFT JOIN tblQAFlag qf ON qf.QAFlagID = rq.QAFlagID LEFT JOIN tblQAFlag af ON af.QAFlagID = r.Actual_QAFlagID
   WHERE r.Deleted = 0 AND r.AssessmentTypeID = AssessmentTypeID
     AND r.EndDate BETWEEN COALESCE(DateFrom, '1900-01-01') AND COALESCE(DateTo, '2100-01-01')
   ORDER BY r.EndDate DESC, r.ResponseID, q.QuestionOrder, q.AssessmentQuestionID;
END//

-- Assessment expiry: active assessments past their expiry date, with the previous version and the group to tell.
CREATE OR REPLACE PROCEDURE QRY_Assessment_AutoExpiry()
BEGIN
  SELECT a.AssessmentID, a.AssessmentName, a.Version, a.PreviousAssessmentID, p.AssessmentName AS PreviousAssessmentName,
         p.Version AS PreviousVersion, p.AssessmentStatusID AS PreviousAssessmentStatusID, a.Expired_NotificationGroupID,
         g.NotificationGroupName AS NotificationGroup
    FROM tblAssessment a LEFT JOIN tblAssessment p ON p.AssessmentID = a.PreviousAssessmentID
    LEFT JOIN tblNotificationGroup g ON g.NotificationGroupID = a.Expired_NotificationGroupID
   WHERE a.AssessmentStatusID = 3 AND a.ExpiryDate <= NOW(3)
   ORDER BY a.AssessmentID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentStatus_List(UserID INT)
BEGIN
  SELECT s.AssessmentStatusID, s.AssessmentStatus FROM tblAssessmentStatus s ORDER BY s.AssessmentStatusID;
END//
CREATE OR REPLACE PROCEDURE UP_Assessment_Status(AssessmentID INT, AssessmentStatusID INT, UserID INT)
BEGIN
  UPDATE tblAssessment a SET a.AssessmentStatusID = AssessmentStatusID, a.Active = (AssessmentStatusID = 3)
   WHERE a.AssessmentID = AssessmentID;
END//
CREATE OR REPLACE PROCEDURE QRY_NotificationGroup_Users(NotificationGroupID INT)
BEGIN
  SELECT u.UserID, u.FullName, u.Email FROM tblNotificationGroupUser g JOIN tblUser u ON u.UserID = g.UserID
   WHERE g.NotificationGroupID = NotificationGroupID AND u.LeftCompany = 0 AND u.Deleted = 0 ORDER BY u.FullName;
END//
-- A shelved assessment (first set) and who is told (second set): the administrators.
CREATE OR REPLACE PROCEDURE QRY_Assessment_AlertShelved(AssessmentID INT)
BEGIN
  SELECT a.AssessmentID, a.AssessmentName, a.Version FROM tblAssessment a WHERE a.AssessmentID = AssessmentID;
  SELECT u.UserID, u.FullName, u.Email FROM tblUser u
   WHERE u.UserLevel = 1 AND u.Email IS NOT NULL AND u.LeftCompany = 0 AND u.Deleted = 0;
END//
DELIMITER ;
