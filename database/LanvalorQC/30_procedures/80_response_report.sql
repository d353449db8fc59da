-- The response report (clsResponseReport, layout ResponseReport in 011 CommonReports.xml): the checks in the user's
-- TEMP_Selected (SelectedID = ResponseID, filled by the report from frmViewResponses or an alert), with their header
-- answers, question answers, footer answers, QC actions and attached pictures; each set linked by ResponseID.
DELIMITER //
CREATE OR REPLACE PROCEDURE RPT_Response_Response(UserID INT, ShowCA BOOLEAN, ShowGuidance BOOLEAN, FilterApplied BOOLEAN, AppID INT)
BEGIN
  SELECT r.ResponseID, t.AssessmentTypeName AS AssessmentType, a.AssessmentName,
         (SELECT MIN(s.SupplierName) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
            JOIN tblSupplier s ON s.SupplierID = h.SourceID WHERE h.ResponseID = r.ResponseID AND ah.DataLookupID = 1) AS Supplier,
         sc.StockCode, sc.StockCodeDescription AS Product, r.StartDate AS ResponseDate, r.EndDate,
         u.FullName AS `User`, u.FullName, r.Actual_QAFlagID, f.QAFlag, r.Actual_Score AS QAScore, r.Comments
    FROM TEMP_Selected ts JOIN tblResponse r ON r.ResponseID = ts.SelectedID
    JOIN tblAssessmentType t ON t.AssessmentTypeID = r.AssessmentTypeID LEFT JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID
    LEFT JOIN tblStockCode sc ON sc.StockCodeID = COALESCE(
         (SELECT MIN(h.SourceID) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
           WHERE h.ResponseID = r.ResponseID AND ah.DataLookupID = 2), a.StockCodeID)
    LEFT JOIN tblUser u ON u.UserID = r.UserID LEFT JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID
   WHERE ts.UserID = UserID AND r.Deleted = 0
   ORDER BY ts.TempSelectedID;
END//
CREATE OR REPLACE PROCEDURE RPT_Response_ResponseHeader(UserID INT)
BEGIN
  SELECT h.ResponseID, ah.HeaderText, COALESCE(h.Response, CAST(CAST(h.Header_Numeric AS DOUBLE) AS CHAR), DATE_FORMAT(h.Header_Date, '%d/%m/%Y')) AS HeaderValue
    FROM TEMP_Selected ts JOIN tblResponseHeader h ON h.ResponseID = ts.SelectedID
    JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
   WHERE ts.UserID = UserID ORDER BY h.ResponseID, ah.HeaderOrder, ah.AssessmentHeaderID;
END//
CREATE OR REPLACE PROCEDURE RPT_Response_ResponseQuestion(UserID INT, ShowCA BOOLEAN, ShowGuidance BOOLEAN)
BEGIN
  SELECT rq.ResponseID, q.QuestionText,
         COALESCE(rq.Response, CAST(CAST(rq.Response_Numeric AS DOUBLE) AS CHAR), CASE rq.Response_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) AS ResponseText,
         rq.QAFlagID, f.QAFlag, rq.Score, rq.QuestionComment AS Comments, IF(ShowGuidance, q.ShortGuidance, NULL) AS Guidance
    FROM TEMP_Selected ts JOIN tblResponseQuestion rq ON rq.ResponseID = ts.SelectedID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID LEFT JOIN tblQAFlag f ON f.QAFlagID = rq.QAFlagID
   WHERE ts.UserID = UserID ORDER BY rq.ResponseID, q.QuestionOrder, q.AssessmentQuestionID;
END//
-- Shelf-life checks' samples by day (UserID -1: none, the report asks for them only for a shelf-life type).
CREATE OR REPLACE PROCEDURE RPT_Response_ResponseQuestion_ShelfLife(UserID INT, ShowCA BOOLEAN)
BEGIN
  SELECT s.ResponseID, s.SampleNo, q.QuestionOrder AS QuestionNo, q.QuestionText AS Question,
         COALESCE(CAST(s.Sample_Numeric AS CHAR), CASE s.Sample_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) AS Response_Text, s.Recommended_QAFlagID,
         CAST(NULL AS CHAR(500)) AS QuestionComments, (q.Sample_DataTypeID IN (7, 8) OR q.DataTypeID IN (7, 8)) AS ChartQuestion,
         s.Sample_Numeric AS Response_Numeric
    FROM TEMP_Selected ts JOIN tblResponseQuestionSample s ON s.ResponseID = ts.SelectedID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = s.AssessmentQuestionID
   WHERE ts.UserID = UserID ORDER BY s.ResponseID, s.SampleNo, q.QuestionOrder;
END//
-- The day of a shelf-life check its product is displayed until (none kept: 0).
CREATE OR REPLACE PROCEDURE QRY_Response_GetDUDays(ResponseID INT, UserID INT)
BEGIN
  SELECT 0 AS DUDays;
END//
CREATE OR REPLACE PROCEDURE RPT_Response_ResponseFooter(UserID INT)
BEGIN
  SELECT rf.ResponseID, af.FooterText, COALESCE(rf.Response, CAST(CAST(rf.Footer_Numeric AS DOUBLE) AS CHAR),
         CASE rf.Footer_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END, DATE_FORMAT(rf.Footer_Date, '%d/%m/%Y')) AS Response
    FROM TEMP_Selected ts JOIN tblResponseFooter rf ON rf.ResponseID = ts.SelectedID
    JOIN tblAssessmentFooter af ON af.AssessmentFooterID = rf.AssessmentFooterID
   WHERE ts.UserID = UserID ORDER BY rf.ResponseID, af.FooterOrder;
END//
CREATE OR REPLACE PROCEDURE RPT_Response_Action(UserID INT)
BEGIN
  SELECT ra.ResponseID, ra.ActionDate, a.QAAction, rr.QAActionReason, f.QAFlag, ra.Comments, u.FullName
    FROM TEMP_Selected ts JOIN tblResponseAction ra ON ra.ResponseID = ts.SelectedID
    JOIN tblQAAction a ON a.QAActionID = ra.QAActionID LEFT JOIN tblQAActionReason rr ON rr.QAActionReasonID = ra.QAActionReasonID
    LEFT JOIN tblQAFlag f ON f.QAFlagID = ra.Action_QAFlagID LEFT JOIN tblUser u ON u.UserID = ra.UserID
   WHERE ts.UserID = UserID ORDER BY ra.ResponseID, ra.ActionDate;
END//
-- Pictures attached to the checks (attachment source 1) and to their corrective actions (none for questions); a picture
-- kept in Lanvalor Storage has only its LanvalorStorageId here, and QCReport fills its Attachment from there.
CREATE OR REPLACE PROCEDURE RPT_Response_AttachmentImages(UserID INT)
BEGIN
  SELECT t.SourceObjectID AS ResponseID, t.AttachmentID, t.AttachmentTitle, t.AttachmentFileName, t.Attachment,
         t.LanvalorStorageId
    FROM TEMP_Selected ts JOIN tblAttachment t ON t.AttachmentSourceID = 1 AND t.SourceObjectID = ts.SelectedID AND t.Deleted = 0
   WHERE ts.UserID = UserID AND LOWER(t.AttachmentFileName) REGEXP '\\.(jpe?g|png|gif|bmp)$'
   ORDER BY t.SourceObjectID, t.AttachmentID;
END//
CREATE OR REPLACE PROCEDURE RPT_Response_ResponseQuestion_CAImages(UserID INT)
BEGIN
  SELECT ts.SelectedID AS ResponseID, t.AttachmentID, t.AttachmentTitle, t.Attachment, t.LanvalorStorageId
    FROM TEMP_Selected ts JOIN tblCorrectiveAction c ON (c.CASourceID = 1 AND c.SourceObjectID = ts.SelectedID)
      OR (c.CASourceID = 2 AND c.SourceObjectID IN (SELECT q.ResponseQuestionID FROM tblResponseQuestion q WHERE q.ResponseID = ts.SelectedID))
    JOIN tblAttachment t ON t.AttachmentSourceID = 2 AND t.SourceObjectID = c.CorrectiveActionID AND t.Deleted = 0
   WHERE ts.UserID = UserID AND LOWER(t.AttachmentFileName) REGEXP '\\.(jpe?g|png|gif|bmp)$';
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_GetAssessmentFormat(AssessmentTypeID INT)
BEGIN
  SELECT t.AssessmentFormatID FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
-- The company the selected checks belong to (one company: its default).
CREATE OR REPLACE PROCEDURE QRY_TEMP_Selected_CompanyID(UserID INT)
BEGIN
  SELECT 0 AS CompanyID;
END//
DELIMITER ;
