-- The multi-check report (011 clsMultiCheck_ResponseReport, layout MultiCheck_ResponseReport in CommonReports.xml):
-- the multi-checks in the user's TEMP_Selected (SelectedID = the parent check's ResponseID, in the order given), each
-- with its child checks (tblResponse.ParentResponseGUID = the parent's ResponseGUID) laid out as check columns. In the
-- header and question rows SelectedValue is the parent's ResponseID on a child check's row and NULL on the parent's own
-- row; the class numbers the child checks in the order their rows come (by ResponseID within each parent).
DELIMITER //
-- The parent checks, one row each, with how many child checks they hold.
CREATE OR REPLACE PROCEDURE RPT_Response_MultiCheck(UserID INT, FilterApplied BOOLEAN, AppID INT)
BEGIN
  SELECT r.ResponseID, t.AssessmentTypeName AS AssessmentType, a.AssessmentName, r.StartDate AS ResponseDate, r.EndDate,
         u.FullName, f.QAFlag, r.Actual_Score AS QAScore, r.Comments,
         (SELECT COUNT(*) FROM tblResponse c WHERE c.ParentResponseGUID = r.ResponseGUID AND c.Deleted = 0) AS NoOfChildChecks
    FROM TEMP_Selected ts JOIN tblResponse r ON r.ResponseID = ts.SelectedID
    JOIN tblAssessmentType t ON t.AssessmentTypeID = r.AssessmentTypeID LEFT JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID
    LEFT JOIN tblUser u ON u.UserID = r.UserID LEFT JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID
   WHERE ts.UserID = UserID AND r.Deleted = 0
   ORDER BY ts.TempSelectedID;
END//
-- Header answers of the parents (SelectedValue NULL) and of their child checks; VariableItem marks a header answered
-- per child check (a parent's own answer to one is its summary).
CREATE OR REPLACE PROCEDURE RPT_Response_MultiCheckHeader(UserID INT)
BEGIN
  SELECT x.ResponseID, x.SelectedValue, ah.HeaderText,
         COALESCE(h.Response, CAST(CAST(h.Header_Numeric AS DOUBLE) AS CHAR), DATE_FORMAT(h.Header_Date, '%d/%m/%Y')) AS Header_Text,
         h.Header_Numeric, ah.VariableItem, x.NoOfChildChecks
    FROM (SELECT ts.TempSelectedID, p.ResponseID, CAST(NULL AS INT) AS SelectedValue, 0 AS IsChild,
                 (SELECT COUNT(*) FROM tblResponse c WHERE c.ParentResponseGUID = p.ResponseGUID AND c.Deleted = 0) AS NoOfChildChecks
            FROM TEMP_Selected ts JOIN tblResponse p ON p.ResponseID = ts.SelectedID
           WHERE ts.UserID = UserID AND p.Deleted = 0
          UNION ALL
          SELECT ts.TempSelectedID, c.ResponseID, p.ResponseID, 1,
                 (SELECT COUNT(*) FROM tblResponse c2 WHERE c2.ParentResponseGUID = p.ResponseGUID AND c2.Deleted = 0)
            FROM TEMP_Selected ts JOIN tblResponse p ON p.ResponseID = ts.SelectedID
            JOIN tblResponse c ON c.ParentResponseGUID = p.ResponseGUID AND c.Deleted = 0
           WHERE ts.UserID = UserID AND p.Deleted = 0) x
    JOIN tblResponseHeader h ON h.ResponseID = x.ResponseID
    JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
   ORDER BY x.TempSelectedID, x.IsChild, x.ResponseID, ah.HeaderOrder, ah.AssessmentHeaderID;
END//
-- Question answers of the parents (SelectedValue NULL: the summary column) and of their child checks, with each answer's
-- flag colour and its check's overall score, flag and colour.
CREATE OR REPLACE PROCEDURE RPT_Response_MultiCheckQuestion(UserID INT)
BEGIN
  SELECT x.ResponseID, x.SelectedValue, q.AssessmentQuestionID, CAST(q.QuestionOrder AS CHAR) AS QuestionNumber, q.QuestionText AS Question,
         LPAD(q.QuestionOrder, 6, '0') AS QuestionLevelSort,
         EXISTS (SELECT 1 FROM tblAssessmentQuestion s WHERE s.ParentQuestionID = q.AssessmentQuestionID) AS IsSectionHeaderRow,
         COALESCE(rq.Response, CAST(CAST(rq.Response_Numeric AS DOUBLE) AS CHAR), CASE rq.Response_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) AS Response_Text,
         rq.QAFlagID AS Recommended_QAFlagID, CAST(ROUND(r.Actual_Score) AS INT) AS Actual_Score, ovf.QAFlag AS OverallFlag,
         qf.Colour AS QAFlagBackColour, ovf.Colour AS OverallBackColour, 2 AS RecordStatus
    FROM (SELECT ts.TempSelectedID, p.ResponseID, CAST(NULL AS INT) AS SelectedValue, 0 AS IsChild
            FROM TEMP_Selected ts JOIN tblResponse p ON p.ResponseID = ts.SelectedID
           WHERE ts.UserID = UserID AND p.Deleted = 0
          UNION ALL
          SELECT ts.TempSelectedID, c.ResponseID, p.ResponseID, 1
            FROM TEMP_Selected ts JOIN tblResponse p ON p.ResponseID = ts.SelectedID
            JOIN tblResponse c ON c.ParentResponseGUID = p.ResponseGUID AND c.Deleted = 0
           WHERE ts.UserID = UserID AND p.Deleted = 0) x
    JOIN tblResponse r ON r.ResponseID = x.ResponseID
    JOIN tblResponseQuestion rq ON rq.ResponseID = x.ResponseID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
    LEFT JOIN tblQAFlag qf ON qf.QAFlagID = rq.QAFlagID LEFT JOIN tblQAFlag ovf ON ovf.QAFlagID = r.Actual_QAFlagID
   ORDER BY x.TempSelectedID, x.IsChild, x.ResponseID, q.QuestionOrder, q.AssessmentQuestionID;
END//
-- Comments on the parents and their child checks: each check's own comments (Question NULL) and each answer's comment.
CREATE OR REPLACE PROCEDURE RPT_Response_MultiCheck_Comments(UserID INT)
BEGIN
  SELECT x.ResponseID, x.ParentID, x.Question, x.Comments
    FROM (SELECT ts.TempSelectedID, r.ResponseID, p.ResponseID AS ParentID, NULL AS Question, r.Comments, 0 AS QuestionOrder
            FROM TEMP_Selected ts JOIN tblResponse p ON p.ResponseID = ts.SelectedID
            JOIN tblResponse r ON (r.ResponseID = p.ResponseID OR r.ParentResponseGUID = p.ResponseGUID) AND r.Deleted = 0
           WHERE ts.UserID = UserID AND r.Comments IS NOT NULL AND r.Comments <> ''
          UNION ALL
          SELECT ts.TempSelectedID, r.ResponseID, p.ResponseID, q.QuestionText, rq.QuestionComment, q.QuestionOrder
            FROM TEMP_Selected ts JOIN tblResponse p ON p.ResponseID = ts.SelectedID
            JOIN tblResponse r ON (r.ResponseID = p.ResponseID OR r.ParentResponseGUID = p.ResponseGUID) AND r.Deleted = 0
            JOIN tblResponseQuestion rq ON rq.ResponseID = r.ResponseID
            JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
           WHERE ts.UserID = UserID AND rq.QuestionComment IS NOT NULL AND rq.QuestionComment <> '') x
   ORDER BY x.TempSelectedID, x.ResponseID, x.QuestionOrder;
END//
-- Pictures attached (attachment source 1) to the parents and their child checks; ParentID is NULL on the parent's own.
-- A picture kept in Lanvalor Storage has only its LanvalorStorageId here, and QCReport fills its Attachment from there.
CREATE OR REPLACE PROCEDURE RPT_Response_MultiCheck_Attachments(UserID INT)
BEGIN
  SELECT r.ResponseID, IF(r.ResponseID = p.ResponseID, NULL, p.ResponseID) AS ParentID, t.AttachmentID, t.AttachmentTitle,
         t.AttachmentFileName, t.Attachment, t.LanvalorStorageId
    FROM TEMP_Selected ts JOIN tblResponse p ON p.ResponseID = ts.SelectedID
    JOIN tblResponse r ON (r.ResponseID = p.ResponseID OR r.ParentResponseGUID = p.ResponseGUID) AND r.Deleted = 0
    JOIN tblAttachment t ON t.AttachmentSourceID = 1 AND t.SourceObjectID = r.ResponseID AND t.Deleted = 0
   WHERE ts.UserID = UserID AND LOWER(t.AttachmentFileName) REGEXP '\\.(jpe?g|png|gif|bmp)$'
   ORDER BY ts.TempSelectedID, r.ResponseID, t.AttachmentID;
END//
-- clsResponse.GetParent (the multi-check report takes a child check's parent): the parent check of a child check of a
-- multi-check, by the child's ResponseID or GUID; no row for a check with no parent.
CREATE OR REPLACE PROCEDURE QRY_Response_Parent_Lookup(UserID INT, ResponseID INT, GUID CHAR(36))
BEGIN
  SELECT p.ResponseID, p.ResponseGUID AS GUID FROM tblResponse c JOIN tblResponse p ON p.ResponseGUID = c.ParentResponseGUID
   WHERE c.ResponseID = ResponseID OR c.ResponseGUID = GUID;
END//
DELIMITER ;
