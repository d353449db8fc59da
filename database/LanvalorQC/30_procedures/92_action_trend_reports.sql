-- Reports an outside program (QC Office/web) runs through 011's public report classes: the QC action summary
-- (clsQCActionSummaryReport) and response action report (clsResponseActionReport), the trend report (clsQCTrendReport),
-- the temporary specification report (clsTempSpecReport) and the comparison of up to three checks
-- (clsResponseComparisonReport, ResponseComparison.xml). Each *_FillSelected puts the checks into the user's TEMP_Selected.
DELIMITER //
-- The id of one kind of report filter value (eReportFilterID) a check has: 1 its supplier (header on system look-up 1),
-- 2 its stock code (header on look-up 2, else its assessment's), 6 the location of its user, 11 its user, 24 its type.
CREATE OR REPLACE FUNCTION fnCheckFilterID(pFilterTypeID INT, pResponseID INT) RETURNS INT READS SQL DATA
BEGIN
  RETURN CASE pFilterTypeID
    WHEN 1 THEN (SELECT MIN(h.SourceID) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
                  WHERE h.ResponseID = pResponseID AND ah.DataLookupID = 1)
    WHEN 2 THEN COALESCE((SELECT MIN(h.SourceID) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
                           WHERE h.ResponseID = pResponseID AND ah.DataLookupID = 2),
                         (SELECT a.StockCodeID FROM tblResponse r JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID WHERE r.ResponseID = pResponseID))
    WHEN 6 THEN (SELECT u.LocationID FROM tblResponse r JOIN tblUser u ON u.UserID = r.UserID WHERE r.ResponseID = pResponseID)
    WHEN 11 THEN (SELECT r.UserID FROM tblResponse r WHERE r.ResponseID = pResponseID)
    WHEN 24 THEN (SELECT r.AssessmentTypeID FROM tblResponse r WHERE r.ResponseID = pResponseID)
  END;
END//
-- The name of that value (a report's group text).
CREATE OR REPLACE FUNCTION fnCheckFilterText(pFilterTypeID INT, pResponseID INT) RETURNS VARCHAR(500) READS SQL DATA
BEGIN
  DECLARE id INT DEFAULT fnCheckFilterID(pFilterTypeID, pResponseID);
  RETURN CASE pFilterTypeID
    WHEN 1 THEN (SELECT s.SupplierName FROM tblSupplier s WHERE s.SupplierID = id)
    WHEN 2 THEN (SELECT s.StockCode FROM tblStockCode s WHERE s.StockCodeID = id)
    WHEN 6 THEN (SELECT l.LocationName FROM tblLocation l WHERE l.LocationID = id)
    WHEN 11 THEN (SELECT u.FullName FROM tblUser u WHERE u.UserID = id)
    WHEN 24 THEN (SELECT t.AssessmentTypeName FROM tblAssessmentType t WHERE t.AssessmentTypeID = id)
  END;
END//
-- Whether a check passes one filter tier (no type or no ids: everything passes).
CREATE OR REPLACE FUNCTION fnCheckInFilterList(pFilterTypeID INT, pIDList LONGTEXT, pResponseID INT) RETURNS BOOLEAN READS SQL DATA
BEGIN
  RETURN COALESCE(pFilterTypeID, 0) = 0 OR COALESCE(NULLIF(TRIM(pIDList), ''), '0') = '0'
      OR COALESCE(FIND_IN_SET(fnCheckFilterID(pFilterTypeID, pResponseID), REPLACE(pIDList, ' ', '')), 0) > 0;
END//
-- Whether a check passes the user's current report filter (TEMP_ReportFilter, both tiers).
CREATE OR REPLACE FUNCTION fnCheckPassesReportFilter(pUserID INT, pResponseID INT) RETURNS BOOLEAN READS SQL DATA
BEGIN
  RETURN COALESCE((SELECT fnCheckInFilterList(f.ReportFilterID1, f.FilterID_LIST1, pResponseID) AND fnCheckInFilterList(f.ReportFilterID2, f.FilterID_LIST2, pResponseID)
                     FROM TEMP_ReportFilter f WHERE f.UserID = pUserID), 1);
END//
-- Voided (hidden) checks are shown only while the user's DisplayVoidChecks setting is on (the PDF exports set it).
CREATE OR REPLACE FUNCTION fnDisplayVoidChecks(pUserID INT) RETURNS BOOLEAN READS SQL DATA
BEGIN
  RETURN EXISTS (SELECT 1 FROM TEMP_UserSetting s WHERE s.UserID = pUserID AND s.SettingKey = 'DisplayVoidChecks' AND s.SettingValue IN ('1', 'True', 'true'));
END//
-- The day, week (its Monday) or month (its first day) of GroupByDateID 1, 2 or 3 a date falls in.
CREATE OR REPLACE FUNCTION fnTrendGroupDate(pGroupByDateID INT, pDate DATETIME(3)) RETURNS DATE DETERMINISTIC
BEGIN
  RETURN CASE pGroupByDateID WHEN 2 THEN DATE(pDate) - INTERVAL WEEKDAY(pDate) DAY
                             WHEN 3 THEN DATE(pDate) - INTERVAL (DAYOFMONTH(pDate) - 1) DAY
                             ELSE DATE(pDate) END;
END//

-- QC action summary: the completed checks of the types in the period that a QC action was taken on (their current
-- action), whose own (recommended) flag is one of the colours asked for.
CREATE OR REPLACE PROCEDURE RPT_QCActionSummary_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentTypeID_LIST LONGTEXT,
  ShowRed BOOLEAN, ShowAmber BOOLEAN, ShowGreen BOOLEAN, FilterApplied BOOLEAN)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID)
  SELECT UserID, r.ResponseID FROM tblResponse r
   WHERE r.Deleted = 0 AND r.ResponseStatus = 1 AND r.QAActionID IS NOT NULL AND r.EndDate BETWEEN DateFrom AND DateTo
     AND (COALESCE(AssessmentTypeID_LIST, '') = '' OR FIND_IN_SET(r.AssessmentTypeID, REPLACE(AssessmentTypeID_LIST, ' ', '')) > 0)
     AND ((ShowRed AND r.Recommended_QAFlagID = 3) OR (ShowAmber AND r.Recommended_QAFlagID = 2) OR (ShowGreen AND r.Recommended_QAFlagID = 1))
     AND (r.Hidden = 0 OR fnDisplayVoidChecks(UserID))
     AND (NOT COALESCE(FilterApplied, 0) OR fnCheckPassesReportFilter(UserID, r.ResponseID));
END//
-- One row per group (GroupBy: eReportFilterID; none: 'All') with the checks of each of the first seven QC actions
-- counted, and as a whole-number percentage of the group's checks.
CREATE OR REPLACE PROCEDURE RPT_QCActionSummary(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentTypeID_LIST LONGTEXT,
  ShowTotal BOOLEAN, ShowByPercentage BOOLEAN, GroupBy INT)
BEGIN
  WITH act AS (SELECT a.QAActionID, a.QAAction, ROW_NUMBER() OVER (ORDER BY a.QAActionID) AS Slot FROM tblQAAction a WHERE a.Deleted = 0),
       chk AS (SELECT COALESCE(fnCheckFilterText(GroupBy, r.ResponseID), 'All') AS GroupByText, a.Slot
                 FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN act a ON a.QAActionID = r.QAActionID
                WHERE t.UserID = UserID AND t.TransactionID IS NULL AND a.Slot <= 7)
  SELECT c.GroupByText, COALESCE(ShowByPercentage, 0) AS ShowByPercentage, COALESCE(ShowTotal, 0) AS ShowTotal,
         (SELECT QAAction FROM act WHERE Slot = 1) AS QAAction1Text, (SELECT QAAction FROM act WHERE Slot = 2) AS QAAction2Text,
         (SELECT QAAction FROM act WHERE Slot = 3) AS QAAction3Text, (SELECT QAAction FROM act WHERE Slot = 4) AS QAAction4Text,
         (SELECT QAAction FROM act WHERE Slot = 5) AS QAAction5Text, (SELECT QAAction FROM act WHERE Slot = 6) AS QAAction6Text,
         (SELECT QAAction FROM act WHERE Slot = 7) AS QAAction7Text,
         SUM(c.Slot = 1) AS Question1Count, SUM(c.Slot = 2) AS Question2Count, SUM(c.Slot = 3) AS Question3Count, SUM(c.Slot = 4) AS Question4Count,
         SUM(c.Slot = 5) AS Question5Count, SUM(c.Slot = 6) AS Question6Count, SUM(c.Slot = 7) AS Question7Count,
         ROUND(100 * SUM(c.Slot = 1) / COUNT(*)) AS Question1Perc, ROUND(100 * SUM(c.Slot = 2) / COUNT(*)) AS Question2Perc,
         ROUND(100 * SUM(c.Slot = 3) / COUNT(*)) AS Question3Perc, ROUND(100 * SUM(c.Slot = 4) / COUNT(*)) AS Question4Perc,
         ROUND(100 * SUM(c.Slot = 5) / COUNT(*)) AS Question5Perc, ROUND(100 * SUM(c.Slot = 6) / COUNT(*)) AS Question6Perc,
         ROUND(100 * SUM(c.Slot = 7) / COUNT(*)) AS Question7Perc
    FROM chk c GROUP BY c.GroupByText ORDER BY c.GroupByText;
END//

-- Response action report: the checks of one type a QC action was taken on in the period.
CREATE OR REPLACE PROCEDURE RPT_ResponseAction_FillSelected(AssessmentTypeID INT, DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT, FilterApplied BOOLEAN)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID)
  SELECT UserID, r.ResponseID FROM tblResponse r
   WHERE r.Deleted = 0 AND r.AssessmentTypeID = AssessmentTypeID AND (r.Hidden = 0 OR fnDisplayVoidChecks(UserID))
     AND EXISTS (SELECT 1 FROM tblResponseAction ra WHERE ra.ResponseID = r.ResponseID AND ra.ActionDate BETWEEN DateFrom AND DateTo)
     AND (NOT COALESCE(FilterApplied, 0) OR fnCheckPassesReportFilter(UserID, r.ResponseID));
END//
-- Each action taken in the period on those checks, with the check it was taken on.
CREATE OR REPLACE PROCEDURE RPT_ResponseAction(DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT, AssessmentTypeID INT)
BEGIN
  SELECT r.ResponseID, r.EndDate AS CheckDate, a.AssessmentName, fnCheckFilterText(1, r.ResponseID) AS Supplier,
         fnCheckFilterText(2, r.ResponseID) AS StockCode, rf.QAFlag AS CheckFlag, ra.ActionDate, qa.QAAction, rr.QAActionReason,
         f.QAFlag AS ActionFlag, ra.Comments, u.FullName AS ActionBy
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID
    JOIN tblResponseAction ra ON ra.ResponseID = r.ResponseID AND ra.ActionDate BETWEEN DateFrom AND DateTo
    JOIN tblQAAction qa ON qa.QAActionID = ra.QAActionID LEFT JOIN tblQAActionReason rr ON rr.QAActionReasonID = ra.QAActionReasonID
    LEFT JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID LEFT JOIN tblQAFlag rf ON rf.QAFlagID = r.Recommended_QAFlagID
    LEFT JOIN tblQAFlag f ON f.QAFlagID = ra.Action_QAFlagID LEFT JOIN tblUser u ON u.UserID = ra.UserID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL AND r.AssessmentTypeID = AssessmentTypeID
   ORDER BY ra.ActionDate, ra.ResponseActionID;
END//

-- Trend report: the numeric questions and headers of the types to choose from.
CREATE OR REPLACE PROCEDURE QRY_QuestionPool_Numeric_Combo(AssessmentTypeID_LIST LONGTEXT)
BEGIN
  SELECT q.AssessmentQuestionID AS QuestionID, q.QuestionText AS Question
    FROM tblAssessmentQuestion q JOIN tblAssessment a ON a.AssessmentID = q.AssessmentID
   WHERE q.DataTypeID IN (7, 8) AND FIND_IN_SET(a.AssessmentTypeID, REPLACE(COALESCE(AssessmentTypeID_LIST, ''), ' ', '')) > 0
   ORDER BY q.QuestionText, q.AssessmentQuestionID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentHeader_Numeric_Combo(AssessmentTypeID_LIST LONGTEXT)
BEGIN
  SELECT h.AssessmentHeaderID, h.HeaderText FROM tblAssessmentHeader h
   WHERE h.DataTypeID IN (7, 8) AND FIND_IN_SET(h.AssessmentTypeID, REPLACE(COALESCE(AssessmentTypeID_LIST, ''), ' ', '')) > 0
   ORDER BY h.HeaderOrder, h.HeaderText;
END//
-- The completed checks in the user's report filter (its dates, types and tiers) that answered a chosen question or header.
CREATE OR REPLACE PROCEDURE RPT_Trend_FillSelected(UserID INT, QuestionID_LIST LONGTEXT, HeaderID_LIST LONGTEXT)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID)
  SELECT UserID, r.ResponseID FROM tblResponse r LEFT JOIN TEMP_ReportFilter f ON f.UserID = UserID
   WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1
     AND r.EndDate BETWEEN COALESCE(f.DateFrom, '1900-01-01') AND COALESCE(f.DateTo, '2100-01-01')
     AND (COALESCE(f.AssessmentTypeID_LIST, '') = '' OR FIND_IN_SET(r.AssessmentTypeID, REPLACE(f.AssessmentTypeID_LIST, ' ', '')) > 0)
     AND fnCheckPassesReportFilter(UserID, r.ResponseID)
     AND (EXISTS (SELECT 1 FROM tblResponseQuestion rq WHERE rq.ResponseID = r.ResponseID
                   AND FIND_IN_SET(rq.AssessmentQuestionID, REPLACE(COALESCE(QuestionID_LIST, ''), ' ', '')) > 0)
       OR EXISTS (SELECT 1 FROM tblResponseHeader h WHERE h.ResponseID = r.ResponseID
                   AND FIND_IN_SET(h.AssessmentHeaderID, REPLACE(COALESCE(HeaderID_LIST, ''), ' ', '')) > 0));
END//
-- The average answer of each listed question/header (Text) over those checks per day, week or month (GroupDate), and
-- the acceptable minimum and maximum of the listed questions (Threshold, drawn as constraint lines).
CREATE OR REPLACE PROCEDURE RPT_Trend(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentTypeID_LIST LONGTEXT,
  QuestionID_LIST LONGTEXT, HeaderID_LIST LONGTEXT, GroupByDateID INT)
BEGIN
  SELECT v.GroupDate, v.Text, AVG(v.Value) AS Value FROM (
    SELECT fnTrendGroupDate(GroupByDateID, r.EndDate) AS GroupDate, q.QuestionText AS Text, rq.Response_Numeric AS Value
      FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN tblResponseQuestion rq ON rq.ResponseID = r.ResponseID
      JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
     WHERE t.UserID = UserID AND t.TransactionID IS NULL AND rq.Response_Numeric IS NOT NULL
       AND FIND_IN_SET(rq.AssessmentQuestionID, REPLACE(COALESCE(QuestionID_LIST, ''), ' ', '')) > 0
    UNION ALL
    SELECT fnTrendGroupDate(GroupByDateID, r.EndDate), ah.HeaderText, h.Header_Numeric
      FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN tblResponseHeader h ON h.ResponseID = r.ResponseID
      JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
     WHERE t.UserID = UserID AND t.TransactionID IS NULL AND h.Header_Numeric IS NOT NULL
       AND FIND_IN_SET(h.AssessmentHeaderID, REPLACE(COALESCE(HeaderID_LIST, ''), ' ', '')) > 0) v
   GROUP BY v.GroupDate, v.Text ORDER BY v.GroupDate, v.Text;
  SELECT q.QuestionText AS Text, CAST(q.Acceptable_Numeric_Min AS DOUBLE) AS Threshold FROM tblAssessmentQuestion q
   WHERE q.Acceptable_Numeric_Min IS NOT NULL AND FIND_IN_SET(q.AssessmentQuestionID, REPLACE(COALESCE(QuestionID_LIST, ''), ' ', '')) > 0
  UNION ALL
  SELECT q.QuestionText, CAST(q.Acceptable_Numeric_Max AS DOUBLE) FROM tblAssessmentQuestion q
   WHERE q.Acceptable_Numeric_Max IS NOT NULL AND FIND_IN_SET(q.AssessmentQuestionID, REPLACE(COALESCE(QuestionID_LIST, ''), ' ', '')) > 0;
END//

-- Temporary specification report: the completed checks in the period made on a temporary version of an assessment (one
-- with an expiry date), passing the filter tiers given.
CREATE OR REPLACE PROCEDURE RPT_TempSpec_FillSelected(DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT,
  FilterTypeID1 INT, FilterID1_LIST LONGTEXT, FilterText1_LIST LONGTEXT, FilterTypeID2 INT, FilterID2_LIST LONGTEXT, FilterText2_LIST LONGTEXT)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID)
  SELECT UserID, r.ResponseID FROM tblResponse r JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID
   WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1 AND a.ExpiryDate IS NOT NULL AND r.EndDate BETWEEN DateFrom AND DateTo
     AND fnCheckInFilterList(FilterTypeID1, FilterID1_LIST, r.ResponseID) AND fnCheckInFilterList(FilterTypeID2, FilterID2_LIST, r.ResponseID);
END//
-- Per group (GroupBy, then GroupBy2: eReportFilterID; none: 'All') and temporary specification, its checks by flag.
CREATE OR REPLACE PROCEDURE RPT_TempSpec(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), GroupBy INT, GroupBy2 INT)
BEGIN
  SELECT g.GroupByText, g.GroupByText2, a.AssessmentName, a.Version, a.ExpiryDate, COUNT(*) AS NumChecks,
         SUM(r.Actual_QAFlagID = 1) AS NumGreen, SUM(r.Actual_QAFlagID = 2) AS NumAmber, SUM(r.Actual_QAFlagID = 3) AS NumRed
    FROM (SELECT t.SelectedID, COALESCE(fnCheckFilterText(GroupBy, t.SelectedID), 'All') AS GroupByText,
                 COALESCE(fnCheckFilterText(GroupBy2, t.SelectedID), 'All') AS GroupByText2
            FROM TEMP_Selected t WHERE t.UserID = UserID AND t.TransactionID IS NULL) g
    JOIN tblResponse r ON r.ResponseID = g.SelectedID JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID
   GROUP BY g.GroupByText, g.GroupByText2, a.AssessmentID, a.AssessmentName, a.Version, a.ExpiryDate
   ORDER BY g.GroupByText, g.GroupByText2, a.AssessmentName, a.Version;
END//

-- Comparison of the checks in the user's TEMP_Selected (SelectedText = their column, 1 to 3): the checks, their header
-- answers and their question answers side by side (Check1 to Check3).
CREATE OR REPLACE PROCEDURE RPT_Comparison_Response(UserID INT)
BEGIN
  SELECT MAX(IF(t.SelectedText = '1', CONCAT('#', r.ResponseID, ' ', COALESCE(a.AssessmentName, ''), ' ', DATE_FORMAT(r.EndDate, '%d/%m/%Y')), NULL)) AS Check1,
         MAX(IF(t.SelectedText = '2', CONCAT('#', r.ResponseID, ' ', COALESCE(a.AssessmentName, ''), ' ', DATE_FORMAT(r.EndDate, '%d/%m/%Y')), NULL)) AS Check2,
         MAX(IF(t.SelectedText = '3', CONCAT('#', r.ResponseID, ' ', COALESCE(a.AssessmentName, ''), ' ', DATE_FORMAT(r.EndDate, '%d/%m/%Y')), NULL)) AS Check3,
         MAX(IF(t.SelectedText = '1', f.QAFlag, NULL)) AS Flag1, MAX(IF(t.SelectedText = '2', f.QAFlag, NULL)) AS Flag2,
         MAX(IF(t.SelectedText = '3', f.QAFlag, NULL)) AS Flag3,
         MAX(IF(t.SelectedText = '1', u.FullName, NULL)) AS User1, MAX(IF(t.SelectedText = '2', u.FullName, NULL)) AS User2,
         MAX(IF(t.SelectedText = '3', u.FullName, NULL)) AS User3
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID LEFT JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID
    LEFT JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID LEFT JOIN tblUser u ON u.UserID = r.UserID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
  HAVING COUNT(*) > 0;
END//
CREATE OR REPLACE PROCEDURE RPT_Comparison_ResponseHeader(UserID INT)
BEGIN
  SELECT ah.HeaderText,
         MAX(IF(t.SelectedText = '1', CONVERT(COALESCE(h.Response, CAST(CAST(h.Header_Numeric AS DOUBLE) AS CHAR), DATE_FORMAT(h.Header_Date, '%d/%m/%Y')) USING utf8mb4), NULL)) AS Check1,
         MAX(IF(t.SelectedText = '2', CONVERT(COALESCE(h.Response, CAST(CAST(h.Header_Numeric AS DOUBLE) AS CHAR), DATE_FORMAT(h.Header_Date, '%d/%m/%Y')) USING utf8mb4), NULL)) AS Check2,
         MAX(IF(t.SelectedText = '3', CONVERT(COALESCE(h.Response, CAST(CAST(h.Header_Numeric AS DOUBLE) AS CHAR), DATE_FORMAT(h.Header_Date, '%d/%m/%Y')) USING utf8mb4), NULL)) AS Check3
    FROM TEMP_Selected t JOIN tblResponseHeader h ON h.ResponseID = t.SelectedID
    JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY ah.AssessmentHeaderID, ah.HeaderText ORDER BY MIN(ah.HeaderOrder), ah.AssessmentHeaderID;
END//
-- Questions are matched by their text, so the same question of two versions of an assessment shares a row.
CREATE OR REPLACE PROCEDURE RPT_Comparison_ResponseQuestion(UserID INT)
BEGIN
  SELECT q.QuestionText,
         MAX(IF(t.SelectedText = '1', CONVERT(COALESCE(rq.Response, CAST(CAST(rq.Response_Numeric AS DOUBLE) AS CHAR), CASE rq.Response_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) USING utf8mb4), NULL)) AS Check1,
         MAX(IF(t.SelectedText = '2', CONVERT(COALESCE(rq.Response, CAST(CAST(rq.Response_Numeric AS DOUBLE) AS CHAR), CASE rq.Response_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) USING utf8mb4), NULL)) AS Check2,
         MAX(IF(t.SelectedText = '3', CONVERT(COALESCE(rq.Response, CAST(CAST(rq.Response_Numeric AS DOUBLE) AS CHAR), CASE rq.Response_Boolean WHEN 1 THEN 'Yes' WHEN 0 THEN 'No' END) USING utf8mb4), NULL)) AS Check3,
         MAX(IF(t.SelectedText = '1', f.QAFlag, NULL)) AS Flag1, MAX(IF(t.SelectedText = '2', f.QAFlag, NULL)) AS Flag2,
         MAX(IF(t.SelectedText = '3', f.QAFlag, NULL)) AS Flag3
    FROM TEMP_Selected t JOIN tblResponseQuestion rq ON rq.ResponseID = t.SelectedID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID LEFT JOIN tblQAFlag f ON f.QAFlagID = rq.QAFlagID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY q.QuestionText ORDER BY MIN(q.QuestionOrder), q.QuestionText;
END//
DELIMITER ;
