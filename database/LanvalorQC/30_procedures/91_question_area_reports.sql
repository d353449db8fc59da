-- The question performance (clsQuestionPerformanceReport), question response (clsQuestionResponseReport), supplier
-- question response (clsSupplierQuestionResponseReport) and area (clsAreaReport) reports: completed checks only.
-- The user's report filter (TEMP_ReportFilter, written by clsReportFilter.ApplyFilter) narrows the checks by its dates,
-- check types and supplier (1), stock code (2), location (6) and user (11) tiers. A type list of '' / '0' / NULL means
-- every type. A report "group by" is a report filter id (eReportFilterID): its value for a check heads the group.

-- The stock code levels the area report reports on (clsAreaReport.eReportOn: 3 area, 4 group, 5 sub-group).
ALTER TABLE tblStockCode ADD COLUMN IF NOT EXISTS StockCodeArea VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS StockCodeGroup VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS StockCodeSubGroup VARCHAR(100) NULL;

DELIMITER //
-- A check's supplier (its header answer to the supplier look-up) and stock code (its stock-code header answer, else
-- its assessment's stock code), as vwResponseSupplierProduct has them.
CREATE OR REPLACE FUNCTION fnQuestionArea_SupplierID(pResponseID INT) RETURNS INT READS SQL DATA
BEGIN
  RETURN (SELECT MIN(h.SourceID) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
           WHERE h.ResponseID = pResponseID AND ah.DataLookupID = 1);
END//
CREATE OR REPLACE FUNCTION fnQuestionArea_StockCodeID(pResponseID INT) RETURNS INT READS SQL DATA
BEGIN
  RETURN COALESCE((SELECT MIN(h.SourceID) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
                    WHERE h.ResponseID = pResponseID AND ah.DataLookupID = 2),
                  (SELECT a.StockCodeID FROM tblResponse r JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID WHERE r.ResponseID = pResponseID));
END//
-- Whether a completed check passes the user's report filter (no filter row: every check passes).
CREATE OR REPLACE FUNCTION fnQuestionArea_FilterPasses(pUserID INT, pResponseID INT) RETURNS BOOLEAN READS SQL DATA
BEGIN
  RETURN NOT EXISTS (SELECT 1 FROM TEMP_ReportFilter f WHERE f.UserID = pUserID)
      OR EXISTS (SELECT 1 FROM TEMP_ReportFilter f JOIN tblResponse r ON r.ResponseID = pResponseID JOIN tblUser u ON u.UserID = r.UserID
                  WHERE f.UserID = pUserID AND r.EndDate BETWEEN COALESCE(f.DateFrom, '1900-01-01') AND COALESCE(f.DateTo, '2100-01-01')
                    AND (COALESCE(f.AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(r.AssessmentTypeID, REPLACE(f.AssessmentTypeID_LIST, ' ', '')) > 0)
                    AND fnReportFilterPasses(pUserID, 1, fnQuestionArea_SupplierID(r.ResponseID))
                    AND fnReportFilterPasses(pUserID, 2, fnQuestionArea_StockCodeID(r.ResponseID))
                    AND fnReportFilterPasses(pUserID, 6, u.LocationID) AND fnReportFilterPasses(pUserID, 11, r.UserID));
END//
-- The text a check is grouped under for a group-by (report filter id); '' for no grouping or one not known here.
CREATE OR REPLACE FUNCTION fnQuestionArea_GroupByText(pGroupBy INT, pResponseID INT) RETURNS VARCHAR(500) READS SQL DATA
BEGIN
  RETURN COALESCE(CASE pGroupBy
    WHEN 1 THEN (SELECT s.SupplierName FROM tblSupplier s WHERE s.SupplierID = fnQuestionArea_SupplierID(pResponseID))
    WHEN 2 THEN (SELECT sc.StockCode FROM tblStockCode sc WHERE sc.StockCodeID = fnQuestionArea_StockCodeID(pResponseID))
    WHEN 3 THEN (SELECT sc.StockCodeArea FROM tblStockCode sc WHERE sc.StockCodeID = fnQuestionArea_StockCodeID(pResponseID))
    WHEN 4 THEN (SELECT sc.StockCodeGroup FROM tblStockCode sc WHERE sc.StockCodeID = fnQuestionArea_StockCodeID(pResponseID))
    WHEN 5 THEN (SELECT sc.StockCodeSubGroup FROM tblStockCode sc WHERE sc.StockCodeID = fnQuestionArea_StockCodeID(pResponseID))
    WHEN 6 THEN (SELECT l.LocationName FROM tblResponse r JOIN tblUser u ON u.UserID = r.UserID JOIN tblLocation l ON l.LocationID = u.LocationID
                  WHERE r.ResponseID = pResponseID)
    WHEN 11 THEN (SELECT u.FullName FROM tblResponse r JOIN tblUser u ON u.UserID = r.UserID WHERE r.ResponseID = pResponseID)
    WHEN 24 THEN (SELECT t.AssessmentTypeName FROM tblResponse r JOIN tblAssessmentType t ON t.AssessmentTypeID = r.AssessmentTypeID
                   WHERE r.ResponseID = pResponseID)
  END, '');
END//

-- Question performance. What a question is reported on (ReportOn, clsQuestionPerformanceReport.GetReportOnOptions):
-- 1 its question group (the top question above it), 2 its sub-group (the question it sits under), 3 the question
-- itself, 4 the assessment (check) it belongs to; a question with nothing above it is its own group and sub-group.
CREATE OR REPLACE FUNCTION fnQuestionArea_ReportOnID(pReportOn INT, pAssessmentQuestionID INT) RETURNS INT READS SQL DATA
BEGIN
  RETURN (SELECT CASE pReportOn WHEN 1 THEN COALESCE(gp.AssessmentQuestionID, p.AssessmentQuestionID, q.AssessmentQuestionID)
                                WHEN 2 THEN COALESCE(p.AssessmentQuestionID, q.AssessmentQuestionID)
                                WHEN 4 THEN q.AssessmentID ELSE q.AssessmentQuestionID END
            FROM tblAssessmentQuestion q LEFT JOIN tblAssessmentQuestion p ON p.AssessmentQuestionID = q.ParentQuestionID
            LEFT JOIN tblAssessmentQuestion gp ON gp.AssessmentQuestionID = p.ParentQuestionID
           WHERE q.AssessmentQuestionID = pAssessmentQuestionID);
END//
-- The items a question performance report can be run on, for the types (ID, Text: the caller's SelectedQuestions).
CREATE OR REPLACE PROCEDURE QRY_QuestionPool_ReportOnOptionsByAssessmentType(AssessmentTypeID_LIST LONGTEXT, ReportOn INT)
BEGIN
  SELECT DISTINCT o.ID, COALESCE(a.AssessmentName, oq.QuestionText) AS Text
    FROM (SELECT fnQuestionArea_ReportOnID(ReportOn, q.AssessmentQuestionID) AS ID
            FROM tblAssessmentQuestion q JOIN tblAssessment qa ON qa.AssessmentID = q.AssessmentID
           WHERE COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(qa.AssessmentTypeID, REPLACE(AssessmentTypeID_LIST, ' ', '')) > 0) o
    LEFT JOIN tblAssessment a ON ReportOn = 4 AND a.AssessmentID = o.ID
    LEFT JOIN tblAssessmentQuestion oq ON ReportOn <> 4 AND oq.AssessmentQuestionID = o.ID
   ORDER BY Text;
END//
-- The ten questions answered amber or red most often in the period (ID, Text, NumIssues).
CREATE OR REPLACE PROCEDURE QRY_ResponseQuestion_Top10Issues_Filtered(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3),
    AssessmentTypeID_LIST LONGTEXT, IsFilterApplied BOOLEAN)
BEGIN
  SELECT q.AssessmentQuestionID AS ID, q.QuestionText AS Text, COUNT(*) AS NumIssues
    FROM tblResponse r JOIN tblResponseQuestion rq ON rq.ResponseID = r.ResponseID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
   WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1 AND r.EndDate BETWEEN DateFrom AND DateTo AND rq.QAFlagID IN (2, 3)
     AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(r.AssessmentTypeID, REPLACE(AssessmentTypeID_LIST, ' ', '')) > 0)
     AND (NOT COALESCE(IsFilterApplied, 0) OR fnQuestionArea_FilterPasses(UserID, r.ResponseID))
   GROUP BY q.AssessmentQuestionID, q.QuestionText ORDER BY COUNT(*) DESC, q.QuestionText LIMIT 10;
END//
-- The checks the user's report filter lets through go into TEMP_SelectedItem (TEMP_Selected holds the chosen items).
CREATE OR REPLACE PROCEDURE RPT_QuestionPerformance_FillResponses(UserID INT)
BEGIN
  DELETE FROM TEMP_SelectedItem WHERE TEMP_SelectedItem.UserID = UserID AND TEMP_SelectedItem.TransactionID IS NULL;
  INSERT INTO TEMP_SelectedItem (UserID, SelectedID, SelectedText)
  SELECT UserID, r.ResponseID, NULL FROM tblResponse r
   WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1 AND fnQuestionArea_FilterPasses(UserID, r.ResponseID);
END//
-- Red, amber and green counts per group (GroupBy text) and chosen item (none chosen: every item): answers by their
-- flag, or with ReportByCheck checks, each by the worst flag among its answers to the item.
CREATE OR REPLACE PROCEDURE RPT_QuestionPerformance(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ReportByCheck BOOLEAN,
    ReportOn INT, GroupBy INT, AssessmentTypeID_LIST LONGTEXT)
BEGIN
  DECLARE anyChosen BOOLEAN DEFAULT EXISTS (SELECT 1 FROM TEMP_Selected t WHERE t.UserID = UserID AND t.TransactionID IS NULL);
  SELECT c.GroupBy, c.ID, COALESCE(a.AssessmentName, oq.QuestionText) AS ReportOn,
         SUM(IF(ReportByCheck, c.Worst = 3, c.NumRed)) AS RedQuestions, SUM(IF(ReportByCheck, c.Worst = 2, c.NumAmber)) AS AmberQuestions,
         SUM(IF(ReportByCheck, c.Worst = 1, c.NumGreen)) AS GreenQuestions
    FROM (SELECT fnQuestionArea_GroupByText(GroupBy, r.ResponseID) AS GroupBy, fnQuestionArea_ReportOnID(ReportOn, rq.AssessmentQuestionID) AS ID,
                 r.ResponseID, MAX(rq.QAFlagID) AS Worst, SUM(rq.QAFlagID = 3) AS NumRed, SUM(rq.QAFlagID = 2) AS NumAmber, SUM(rq.QAFlagID = 1) AS NumGreen
            FROM TEMP_SelectedItem ti JOIN tblResponse r ON r.ResponseID = ti.SelectedID
            JOIN tblResponseQuestion rq ON rq.ResponseID = r.ResponseID
           WHERE ti.UserID = UserID AND ti.TransactionID IS NULL AND r.EndDate BETWEEN DateFrom AND DateTo AND rq.QAFlagID IN (1, 2, 3)
             AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(r.AssessmentTypeID, REPLACE(AssessmentTypeID_LIST, ' ', '')) > 0)
           GROUP BY 1, 2, r.ResponseID) c
    LEFT JOIN tblAssessment a ON ReportOn = 4 AND a.AssessmentID = c.ID
    LEFT JOIN tblAssessmentQuestion oq ON ReportOn <> 4 AND oq.AssessmentQuestionID = c.ID
   WHERE NOT anyChosen OR c.ID IN (SELECT t.SelectedID FROM TEMP_Selected t WHERE t.UserID = UserID AND t.TransactionID IS NULL)
   GROUP BY c.GroupBy, c.ID, COALESCE(a.AssessmentName, oq.QuestionText);
END//

-- Question response: the checks of a type (or one assessment) the user's report filter lets through go into TEMP_Selected;
-- those whose flag's colour is switched off are taken out again.
CREATE OR REPLACE PROCEDURE RPT_QuestionResponse_FillResponses(UserID INT, AssessmentTypeID INT, AssessmentID INT)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText)
  SELECT UserID, r.ResponseID, r.Actual_QAFlagID FROM tblResponse r
   WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1 AND r.AssessmentTypeID = AssessmentTypeID
     AND (COALESCE(AssessmentID, 0) = 0 OR r.AssessmentID = AssessmentID) AND fnQuestionArea_FilterPasses(UserID, r.ResponseID);
END//
CREATE OR REPLACE PROCEDURE RPT_QuestionResponse_RemoveSelected(UserID INT, ShowGreen BOOLEAN, ShowAmber BOOLEAN, ShowRed BOOLEAN, AssessmentType INT)
BEGIN
  DELETE t FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
     AND ((r.Actual_QAFlagID = 1 AND NOT ShowGreen) OR (r.Actual_QAFlagID = 2 AND NOT ShowAmber) OR (r.Actual_QAFlagID = 3 AND NOT ShowRed));
END//
-- Per question of the selected checks (in the period, with a shown colour): how many answered it, and by flag.
CREATE OR REPLACE PROCEDURE RPT_QuestionResponse(DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT, ShowGreen BOOLEAN, ShowAmber BOOLEAN,
    ShowRed BOOLEAN, AssessmentTypeID INT)
BEGIN
  SELECT t.AssessmentTypeName AS AssessmentType, a.AssessmentName, q.QuestionText, COUNT(*) AS NumAnswers,
         SUM(rq.QAFlagID = 1) AS NumGreen, SUM(rq.QAFlagID = 2) AS NumAmber, SUM(rq.QAFlagID = 3) AS NumRed,
         ROUND(100 * SUM(rq.QAFlagID = 1) / COUNT(*), 1) AS PercentGreen
    FROM TEMP_Selected ts JOIN tblResponse r ON r.ResponseID = ts.SelectedID
    JOIN tblResponseQuestion rq ON rq.ResponseID = r.ResponseID JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
    LEFT JOIN tblAssessment a ON a.AssessmentID = q.AssessmentID LEFT JOIN tblAssessmentType t ON t.AssessmentTypeID = r.AssessmentTypeID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL AND r.AssessmentTypeID = AssessmentTypeID
     AND r.EndDate BETWEEN DateFrom AND DateTo
     AND ((r.Actual_QAFlagID = 1 AND ShowGreen) OR (r.Actual_QAFlagID = 2 AND ShowAmber) OR (r.Actual_QAFlagID = 3 AND ShowRed))
   GROUP BY t.AssessmentTypeName, a.AssessmentName, q.AssessmentQuestionID, q.QuestionOrder, q.QuestionText
   ORDER BY a.AssessmentName, q.QuestionOrder, q.QuestionText;
END//
-- Per supplier of the selected checks (in the period, with a shown colour): its checks, and for the ten questions
-- answered in a shown colour most often (Question1 the most), how often each of its answers was (NULL text: no question).
CREATE OR REPLACE PROCEDURE RPT_SupplierQuestionResponse(DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT, ShowGreen BOOLEAN,
    ShowAmber BOOLEAN, ShowRed BOOLEAN, AssessmentTypeID INT)
BEGIN
  WITH checks AS (
    SELECT r.ResponseID, fnQuestionArea_SupplierID(r.ResponseID) AS SupplierID
      FROM TEMP_Selected ts JOIN tblResponse r ON r.ResponseID = ts.SelectedID
     WHERE ts.UserID = UserID AND ts.TransactionID IS NULL AND r.AssessmentTypeID = AssessmentTypeID AND r.EndDate BETWEEN DateFrom AND DateTo
       AND ((r.Actual_QAFlagID = 1 AND ShowGreen) OR (r.Actual_QAFlagID = 2 AND ShowAmber) OR (r.Actual_QAFlagID = 3 AND ShowRed))),
  answers AS (
    SELECT c.SupplierID, rq.AssessmentQuestionID FROM checks c JOIN tblResponseQuestion rq ON rq.ResponseID = c.ResponseID
     WHERE (rq.QAFlagID = 1 AND ShowGreen) OR (rq.QAFlagID = 2 AND ShowAmber) OR (rq.QAFlagID = 3 AND ShowRed)),
  top10 AS (
    SELECT x.AssessmentQuestionID, x.QuestionText, ROW_NUMBER() OVER (ORDER BY x.n DESC, x.QuestionText) AS No
      FROM (SELECT an.AssessmentQuestionID, q.QuestionText, COUNT(*) AS n FROM answers an
              JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = an.AssessmentQuestionID
             GROUP BY an.AssessmentQuestionID, q.QuestionText) x),
  counts AS (
    SELECT an.SupplierID, t.No, COUNT(*) AS n FROM answers an JOIN top10 t ON t.AssessmentQuestionID = an.AssessmentQuestionID
     WHERE t.No <= 10 GROUP BY an.SupplierID, t.No)
  SELECT s.SupplierName AS Supplier, COUNT(*) AS NumChecks,
         (SELECT t.QuestionText FROM top10 t WHERE t.No = 1) AS Question1Text, (SELECT t.QuestionText FROM top10 t WHERE t.No = 2) AS Question2Text,
         (SELECT t.QuestionText FROM top10 t WHERE t.No = 3) AS Question3Text, (SELECT t.QuestionText FROM top10 t WHERE t.No = 4) AS Question4Text,
         (SELECT t.QuestionText FROM top10 t WHERE t.No = 5) AS Question5Text, (SELECT t.QuestionText FROM top10 t WHERE t.No = 6) AS Question6Text,
         (SELECT t.QuestionText FROM top10 t WHERE t.No = 7) AS Question7Text, (SELECT t.QuestionText FROM top10 t WHERE t.No = 8) AS Question8Text,
         (SELECT t.QuestionText FROM top10 t WHERE t.No = 9) AS Question9Text, (SELECT t.QuestionText FROM top10 t WHERE t.No = 10) AS Question10Text,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 1), 0) AS Question1Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 2), 0) AS Question2Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 3), 0) AS Question3Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 4), 0) AS Question4Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 5), 0) AS Question5Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 6), 0) AS Question6Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 7), 0) AS Question7Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 8), 0) AS Question8Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 9), 0) AS Question9Count,
         COALESCE((SELECT n FROM counts k WHERE k.SupplierID <=> c.SupplierID AND k.No = 10), 0) AS Question10Count
    FROM checks c LEFT JOIN tblSupplier s ON s.SupplierID = c.SupplierID
   GROUP BY c.SupplierID, s.SupplierName ORDER BY s.SupplierName;
END//

-- Area report: the checks in the period (of the types; with FilterApplied those the report filter lets through) on a
-- stock code whose area / group / sub-group (ReportOn 3 / 4 / 5) is one of the chosen items (TEMP_SelectedItem texts;
-- none chosen, or OverallSummary: any) go into TEMP_Selected with that text.
CREATE OR REPLACE PROCEDURE RPT_Area_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ReportOn INT, OverallSummary BOOLEAN,
    FilterApplied BOOLEAN, AssessmentTypeID_LIST LONGTEXT)
BEGIN
  DECLARE anyChosen BOOLEAN DEFAULT EXISTS (SELECT 1 FROM TEMP_SelectedItem i WHERE i.UserID = UserID AND i.TransactionID IS NULL);
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText)
  SELECT UserID, x.ResponseID, x.Item
    FROM (SELECT r.ResponseID, CASE ReportOn WHEN 3 THEN sc.StockCodeArea WHEN 4 THEN sc.StockCodeGroup ELSE sc.StockCodeSubGroup END AS Item
            FROM tblResponse r JOIN tblStockCode sc ON sc.StockCodeID = fnQuestionArea_StockCodeID(r.ResponseID)
           WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1 AND r.EndDate BETWEEN DateFrom AND DateTo
             AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(r.AssessmentTypeID, REPLACE(AssessmentTypeID_LIST, ' ', '')) > 0)
             AND (NOT COALESCE(FilterApplied, 0) OR fnQuestionArea_FilterPasses(UserID, r.ResponseID))) x
   WHERE x.Item IS NOT NULL
     AND (COALESCE(OverallSummary, 0) OR NOT anyChosen
          OR x.Item IN (SELECT i.SelectedText FROM TEMP_SelectedItem i WHERE i.UserID = UserID AND i.TransactionID IS NULL));
END//
-- The selected checks counted by flag per item (OverallSummary: all as one, 'Overall') and group; the filter texts
-- are shown in the heading.
CREATE OR REPLACE PROCEDURE RPT_Area(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ReportOn INT, GroupBy INT, OverallSummary BOOLEAN,
    ReportFilterID INT, FilterText LONGTEXT, ReportFilter2ID INT, FilterText2 LONGTEXT, AssessmentTypeID_LIST LONGTEXT)
BEGIN
  SELECT x.ReportOn, x.GroupBy, DateFrom, DateTo, CONCAT_WS('; ', NULLIF(FilterText, ''), NULLIF(FilterText2, '')) AS FilterText,
         COUNT(*) AS NumChecks, SUM(x.Flag = 1) AS NumGreen, SUM(x.Flag = 2) AS NumAmber, SUM(x.Flag = 3) AS NumRed,
         ROUND(100 * SUM(x.Flag = 1) / COUNT(*), 1) AS PercentGreen
    FROM (SELECT IF(COALESCE(OverallSummary, 0), 'Overall', ts.SelectedText) AS ReportOn, fnQuestionArea_GroupByText(GroupBy, r.ResponseID) AS GroupBy,
                 r.Actual_QAFlagID AS Flag
            FROM TEMP_Selected ts JOIN tblResponse r ON r.ResponseID = ts.SelectedID
           WHERE ts.UserID = UserID AND ts.TransactionID IS NULL) x
   GROUP BY x.ReportOn, x.GroupBy ORDER BY x.ReportOn, x.GroupBy;
END//
DELIMITER ;
