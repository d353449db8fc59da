-- The alert engine's automated reports (011 clsActiveAlert.CreatePeriodAlerts, notification type 3): the overall
-- (daily) summary (AutomatedReportID 1, clsDailySummaryReport) and the supplier performance summary (2,
-- clsPerformanceReport). Each *_FillSelected puts the completed checks of the chosen types ('' / '0' / NULL: every
-- type; voided ones only while the user shows them) into the user's TEMP_Selected; the main procedure then keeps those
-- completed in the period (and passing its filters) and the sub-report procedures read what is left.
-- A red check is one whose actual flag is red; a rejection one with a quantity rejected.
DELIMITER //
CREATE OR REPLACE PROCEDURE RPT_DailySummary_FillSelected(UserID INT, AssessmentTypeID_LIST LONGTEXT)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID)
  SELECT UserID, r.ResponseID FROM tblResponse r
   WHERE r.Deleted = 0 AND r.ResponseStatus = 1 AND (r.Hidden = 0 OR fnDisplayVoidChecks(UserID))
     AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(r.AssessmentTypeID, REPLACE(AssessmentTypeID_LIST, ' ', '')) > 0);
END//
-- One row per check type: its checks completed in the period by flag. Filters (eReportFilterID) keep the checks whose
-- value of that kind is one of the comma-joined texts.
CREATE OR REPLACE PROCEDURE RPT_DailySummary(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ReportFilterID INT, FilterText LONGTEXT,
    ReportFilter2ID INT, FilterText2 LONGTEXT, AssessmentTypeID_LIST LONGTEXT)
BEGIN
  DELETE t FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
     AND (r.EndDate IS NULL OR r.EndDate NOT BETWEEN DateFrom AND DateTo
          OR (COALESCE(ReportFilterID, 0) > 0 AND COALESCE(FIND_IN_SET(fnCheckFilterText(ReportFilterID, r.ResponseID), FilterText), 0) = 0)
          OR (COALESCE(ReportFilter2ID, 0) > 0 AND COALESCE(FIND_IN_SET(fnCheckFilterText(ReportFilter2ID, r.ResponseID), FilterText2), 0) = 0));
  SELECT at.AssessmentTypeID, at.AssessmentTypeName AS AssessmentType, DateFrom, DateTo, COUNT(*) AS NumChecks,
         SUM(r.Actual_QAFlagID = 1) AS NumGreen, SUM(r.Actual_QAFlagID = 2) AS NumAmber, SUM(r.Actual_QAFlagID = 3) AS NumRed,
         ROUND(100 * SUM(r.Actual_QAFlagID = 3) / COUNT(*), 1) AS PercentRed, SUM(COALESCE(r.QuantityRejected, 0) > 0) AS NumRejected
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN tblAssessmentType at ON at.AssessmentTypeID = r.AssessmentTypeID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY at.AssessmentTypeID, at.AssessmentTypeName ORDER BY at.AssessmentTypeName;
END//
-- The questions answered red in those checks, most red first.
CREATE OR REPLACE PROCEDURE RPT_DailySummary_RedQuestions(UserID INT)
BEGIN
  SELECT at.AssessmentTypeName AS AssessmentType, q.QuestionText, COUNT(*) AS NumAnswers, SUM(rq.QAFlagID = 3) AS NumRed
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN tblResponseQuestion rq ON rq.ResponseID = r.ResponseID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID JOIN tblAssessmentType at ON at.AssessmentTypeID = r.AssessmentTypeID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY at.AssessmentTypeName, q.AssessmentQuestionID, q.QuestionText HAVING SUM(rq.QAFlagID = 3) > 0
   ORDER BY NumRed DESC, at.AssessmentTypeName, q.QuestionText;
END//
-- The suppliers with a red check among them.
CREATE OR REPLACE PROCEDURE RPT_DailySummary_RedSuppliers(UserID INT)
BEGIN
  SELECT s.SupplierName, COUNT(*) AS NumChecks, SUM(r.Actual_QAFlagID = 3) AS NumRed, ROUND(100 * SUM(r.Actual_QAFlagID = 3) / COUNT(*), 1) AS PercentRed
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN tblSupplier s ON s.SupplierID = fnCheckFilterID(1, r.ResponseID)
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY s.SupplierID, s.SupplierName HAVING SUM(r.Actual_QAFlagID = 3) > 0
   ORDER BY NumRed DESC, s.SupplierName;
END//
-- The stock codes with a red check among them.
CREATE OR REPLACE PROCEDURE RPT_DailySummary_RedStockCode(UserID INT)
BEGIN
  SELECT sc.StockCode, sc.StockCodeDescription AS Product, COUNT(*) AS NumChecks, SUM(r.Actual_QAFlagID = 3) AS NumRed
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN tblStockCode sc ON sc.StockCodeID = fnCheckFilterID(2, r.ResponseID)
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY sc.StockCodeID, sc.StockCode, sc.StockCodeDescription HAVING SUM(r.Actual_QAFlagID = 3) > 0
   ORDER BY NumRed DESC, sc.StockCode;
END//
-- Each user's checks by flag.
CREATE OR REPLACE PROCEDURE RPT_DailySummary_User(UserID INT)
BEGIN
  SELECT u.FullName AS UserName, COUNT(*) AS NumChecks, SUM(r.Actual_QAFlagID = 1) AS NumGreen, SUM(r.Actual_QAFlagID = 2) AS NumAmber,
         SUM(r.Actual_QAFlagID = 3) AS NumRed
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN tblUser u ON u.UserID = r.UserID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY u.UserID, u.FullName ORDER BY u.FullName;
END//
-- The checks of each type completed in each hour of the day (the chart's series).
CREATE OR REPLACE PROCEDURE RPT_DailySummary_TimeChart(UserID INT)
BEGIN
  SELECT at.AssessmentTypeName AS AssessmentType, HOUR(r.EndDate) AS EndDate_Hour, COUNT(*) AS NumChecks
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID JOIN tblAssessmentType at ON at.AssessmentTypeID = r.AssessmentTypeID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY HOUR(r.EndDate), at.AssessmentTypeID, at.AssessmentTypeName ORDER BY EndDate_Hour, at.AssessmentTypeName;
END//
-- All checks completed in each hour of the day by flag.
CREATE OR REPLACE PROCEDURE RPT_DailySummary_Time(UserID INT)
BEGIN
  SELECT HOUR(r.EndDate) AS EndDate_Hour, COUNT(*) AS NumChecks, SUM(r.Actual_QAFlagID = 1) AS NumGreen, SUM(r.Actual_QAFlagID = 2) AS NumAmber,
         SUM(r.Actual_QAFlagID = 3) AS NumRed
    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   GROUP BY HOUR(r.EndDate) ORDER BY EndDate_Hour;
END//
-- Corrective actions logged in the period; a filter of a kind a corrective action has (1 supplier assigned, 6 location,
-- 11 user assigned) keeps those with one of the ids.
CREATE OR REPLACE PROCEDURE RPT_DailySummary_CorrectiveAction(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3),
    CAFilterTypeID1 INT, CAFilterID1_LIST LONGTEXT, CAFilterTypeID2 INT, CAFilterID2_LIST LONGTEXT)
BEGIN
  SELECT c.CorrectiveActionID, c.CATitle, s.CAStatus, COALESCE(au.FullName, g.NotificationGroupName, sp.SupplierName) AS AssignedTo,
         c.DateLogged, c.DateDeadline, c.DateCompleted
    FROM tblCorrectiveAction c JOIN tblCorrectiveActionStatus s ON s.CAStatusID = c.CAStatusID
    LEFT JOIN tblUser au ON au.UserID = c.AssignUserID LEFT JOIN tblNotificationGroup g ON g.NotificationGroupID = c.NotificationGroupID
    LEFT JOIN tblSupplier sp ON sp.SupplierID = c.AssignSupplierID
   WHERE c.Deleted = 0 AND c.DateLogged BETWEEN DateFrom AND DateTo
     AND fnCAInFilterList(CAFilterTypeID1, CAFilterID1_LIST, c.AssignSupplierID, c.LocationID, c.AssignUserID)
     AND fnCAInFilterList(CAFilterTypeID2, CAFilterID2_LIST, c.AssignSupplierID, c.LocationID, c.AssignUserID)
   ORDER BY c.DateLogged, c.CorrectiveActionID;
END//
CREATE OR REPLACE FUNCTION fnCAInFilterList(pFilterTypeID INT, pIDList LONGTEXT, pSupplierID INT, pLocationID INT, pUserID INT) RETURNS BOOLEAN DETERMINISTIC
BEGIN
  RETURN COALESCE(pFilterTypeID, 0) NOT IN (1, 6, 11) OR COALESCE(NULLIF(TRIM(pIDList), ''), '0') = '0'
      OR COALESCE(FIND_IN_SET(CASE pFilterTypeID WHEN 1 THEN pSupplierID WHEN 6 THEN pLocationID ELSE pUserID END, REPLACE(pIDList, ' ', '')), 0) > 0;
END//

-- ---------- performance summary ----------
-- The checks of the type (0: every type) that pass the user's report filter.
CREATE OR REPLACE PROCEDURE RPT_PerformanceSummary_FillSelected(UserID INT, AssessmentTypeID INT)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID)
  SELECT UserID, r.ResponseID FROM tblResponse r
   WHERE r.Deleted = 0 AND r.ResponseStatus = 1 AND (r.Hidden = 0 OR fnDisplayVoidChecks(UserID))
     AND (COALESCE(AssessmentTypeID, 0) = 0 OR r.AssessmentTypeID = AssessmentTypeID)
     AND fnCheckPassesReportFilter(UserID, r.ResponseID);
END//
-- Per group (GroupBy: eReportFilterID; none: 'All') of those completed in the period: counts, volumes and percentages of
-- red, amber and rejected checks and the average score, ordered by the SortBy figure (011 eSortBy).
CREATE OR REPLACE PROCEDURE RPT_PerformanceSummary(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), GroupBy INT, SortBy INT,
    SortHighToLow BOOLEAN, AssessmentTypeID INT)
BEGIN
  DELETE t FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
     AND (r.EndDate IS NULL OR r.EndDate NOT BETWEEN DateFrom AND DateTo OR (COALESCE(AssessmentTypeID, 0) > 0 AND r.AssessmentTypeID <> AssessmentTypeID));
  SELECT p.*, DateFrom, DateTo FROM (
    SELECT g.GroupByText, COUNT(*) AS NumChecks, SUM(g.Actual_QAFlagID = 1) AS NumGreen, SUM(g.Actual_QAFlagID = 2) AS AmberCount,
           SUM(g.Actual_QAFlagID = 3) AS RedCount, SUM(g.QuantityRejected > 0) AS RejectCount,
           ROUND(100 * SUM(g.Actual_QAFlagID = 3) / COUNT(*), 1) AS RedPer, ROUND(100 * SUM(g.Actual_QAFlagID = 2) / COUNT(*), 1) AS AmberPer,
           ROUND(100 * SUM(g.QuantityRejected > 0) / COUNT(*), 1) AS RejectPer, ROUND(AVG(g.Actual_Score), 2) AS AveScore,
           SUM(g.QuantityReceived) AS Volume, SUM(IF(g.Actual_QAFlagID = 3, g.QuantityReceived, 0)) AS RedVolume,
           SUM(IF(g.Actual_QAFlagID = 2, g.QuantityReceived, 0)) AS AmberVolume, SUM(g.QuantityRejected) AS RejectVolume,
           ROUND(100 * SUM(IF(g.Actual_QAFlagID = 3, g.QuantityReceived, 0)) / NULLIF(SUM(g.QuantityReceived), 0), 1) AS RedVolumePer,
           ROUND(100 * SUM(IF(g.Actual_QAFlagID = 2, g.QuantityReceived, 0)) / NULLIF(SUM(g.QuantityReceived), 0), 1) AS AmberVolumePer,
           ROUND(100 * SUM(g.QuantityRejected) / NULLIF(SUM(g.QuantityReceived), 0), 1) AS RejectVolumePer
      FROM (SELECT COALESCE(fnCheckFilterText(GroupBy, r.ResponseID), 'All') AS GroupByText, r.Actual_QAFlagID, r.Actual_Score,
                   COALESCE(r.QuantityReceived, 0) AS QuantityReceived, COALESCE(r.QuantityRejected, 0) AS QuantityRejected
              FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID
             WHERE t.UserID = UserID AND t.TransactionID IS NULL) g
     GROUP BY g.GroupByText) p
   ORDER BY fnPerformanceSortValue(SortBy, p.RedPer, p.RedCount, p.AveScore, p.RedVolumePer, p.RedVolume, p.AmberPer, p.AmberCount,
                                   p.AmberVolumePer, p.AmberVolume, p.RejectPer, p.RejectCount, p.RejectVolumePer, p.RejectVolume)
            * IF(COALESCE(SortHighToLow, 1), -1, 1), p.GroupByText;
END//
-- The figure eSortBy names (1 RedPer .. 13 RejectVolume).
CREATE OR REPLACE FUNCTION fnPerformanceSortValue(pSortBy INT, pRedPer DECIMAL(18,4), pRedCount DECIMAL(18,4), pAveScore DECIMAL(18,4),
    pRedVolumePer DECIMAL(18,4), pRedVolume DECIMAL(18,4), pAmberPer DECIMAL(18,4), pAmberCount DECIMAL(18,4), pAmberVolumePer DECIMAL(18,4),
    pAmberVolume DECIMAL(18,4), pRejectPer DECIMAL(18,4), pRejectCount DECIMAL(18,4), pRejectVolumePer DECIMAL(18,4), pRejectVolume DECIMAL(18,4))
    RETURNS DECIMAL(18,4) DETERMINISTIC
BEGIN
  RETURN COALESCE(ELT(pSortBy, pRedPer, pRedCount, pAveScore, pRedVolumePer, pRedVolume, pAmberPer, pAmberCount, pAmberVolumePer, pAmberVolume,
                      pRejectPer, pRejectCount, pRejectVolumePer, pRejectVolume), 0);
END//
-- The chart: per group the percentage of green, red and amber checks (the stacked bars) after the sort figure and the
-- counts (NumGreen, NumRed, NumAmber in columns 3 to 5: the bars' labels), in the report's order.
CREATE OR REPLACE PROCEDURE RPT_PerformanceSummary_Chart(UserID INT, GroupBy INT, SortBy INT, SortHighToLow BOOLEAN)
BEGIN
  SELECT p.GroupByText,
         fnPerformanceSortValue(SortBy, p.RedPer, p.NumRed, p.AveScore, p.RedVolumePer, p.RedVolume, p.AmberPer, p.NumAmber, p.AmberVolumePer,
                                p.AmberVolume, p.RejectPer, p.RejectCount, p.RejectVolumePer, p.RejectVolume) AS SortValue,
         p.NumChecks, p.NumGreen, p.NumRed, p.NumAmber,
         ROUND(100 * p.NumGreen / p.NumChecks, 1) AS Green, p.RedPer AS Red, p.AmberPer AS Amber
    FROM (SELECT g.GroupByText, COUNT(*) AS NumChecks, SUM(g.Actual_QAFlagID = 1) AS NumGreen, SUM(g.Actual_QAFlagID = 2) AS NumAmber,
                 SUM(g.Actual_QAFlagID = 3) AS NumRed, SUM(g.QuantityRejected > 0) AS RejectCount,
                 ROUND(100 * SUM(g.Actual_QAFlagID = 3) / COUNT(*), 1) AS RedPer, ROUND(100 * SUM(g.Actual_QAFlagID = 2) / COUNT(*), 1) AS AmberPer,
                 ROUND(100 * SUM(g.QuantityRejected > 0) / COUNT(*), 1) AS RejectPer, ROUND(AVG(g.Actual_Score), 2) AS AveScore,
                 SUM(IF(g.Actual_QAFlagID = 3, g.QuantityReceived, 0)) AS RedVolume, SUM(IF(g.Actual_QAFlagID = 2, g.QuantityReceived, 0)) AS AmberVolume,
                 SUM(g.QuantityRejected) AS RejectVolume,
                 ROUND(100 * SUM(IF(g.Actual_QAFlagID = 3, g.QuantityReceived, 0)) / NULLIF(SUM(g.QuantityReceived), 0), 1) AS RedVolumePer,
                 ROUND(100 * SUM(IF(g.Actual_QAFlagID = 2, g.QuantityReceived, 0)) / NULLIF(SUM(g.QuantityReceived), 0), 1) AS AmberVolumePer,
                 ROUND(100 * SUM(g.QuantityRejected) / NULLIF(SUM(g.QuantityReceived), 0), 1) AS RejectVolumePer
            FROM (SELECT COALESCE(fnCheckFilterText(GroupBy, r.ResponseID), 'All') AS GroupByText, r.Actual_QAFlagID, r.Actual_Score,
                         COALESCE(r.QuantityReceived, 0) AS QuantityReceived, COALESCE(r.QuantityRejected, 0) AS QuantityRejected
                    FROM TEMP_Selected t JOIN tblResponse r ON r.ResponseID = t.SelectedID
                   WHERE t.UserID = UserID AND t.TransactionID IS NULL) g
           GROUP BY g.GroupByText) p
   ORDER BY SortValue * IF(COALESCE(SortHighToLow, 1), -1, 1), p.GroupByText;
END//
DELIMITER ;
