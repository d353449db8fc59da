-- Supplier and shelf-life reports no screen opens (the office/web side creates them): the supplier comparison
-- (clsSupplierComparisonReport), supplier rejection summary and detail (clsSupplierRejectionReport, the summary's weekly
-- chart through the supplier benchmark procedures), shelf-life analysis and comparison (clsShelfLifeAnalysis,
-- clsShelfLifeComparison) and the purchase-order summary Excel export (clsGenericPOSummaryReport).
-- Each *_FillSelected puts the completed checks in the period (of the chosen check types: '' / '0' / NULL means every
-- type; passing the user's report filter on supplier and user when one is applied) into the user's TEMP_Selected.
-- A check's supplier and product are those of vwResponseSupplierProduct. Suppliers: ShowAllSuppliers off keeps the ten
-- suppliers with the most checks in the period. A red check is a rejection.
-- Shelf life: a shelf-life check is one of a type of format 2 (011 eAssessmentFormat.ShelfLife); its samples are kept
-- by day (tblResponseQuestionSample.SampleNo), a day taking the worst flag of its samples (of the one question asked for,
-- else of all); days out of spec are its amber and red days. Its sub-type is its header answer to system look-up 24
-- (011 eSysLookupTable.Assessmentsubtype). The weight question's first day gives the DU date weight, its last day the
-- depot date weight.
-- A check's purchase order is its header answer on the header row whose SourceObjectColumn is 'PO'.
DELIMITER //
-- Weeks are ISO weeks (Monday to Sunday) numbered within their ISO year (011 SystemGlobals.GetWeekNo/GetYearNo/GetWeekStart).
CREATE OR REPLACE PROCEDURE QRY_GetWeekNo(`Date` DATETIME(3))
BEGIN
  SELECT WEEK(`Date`, 3) AS WeekNo;
END//
CREATE OR REPLACE PROCEDURE QRY_GetYearNo(`Date` DATETIME(3))
BEGIN
  SELECT YEARWEEK(`Date`, 3) DIV 100 AS YearNo;
END//
CREATE OR REPLACE PROCEDURE QRY_GetWeekStart(`Week` INT, `Year` INT)
BEGIN
  -- 4 January is always in ISO week 1.
  SELECT DATE_ADD(DATE_SUB(MAKEDATE(`Year`, 4), INTERVAL WEEKDAY(MAKEDATE(`Year`, 4)) DAY), INTERVAL (`Week` - 1) WEEK) AS WeekStart;
END//

-- ---------- supplier comparison ----------
CREATE OR REPLACE PROCEDURE RPT_SupplierComparison_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ShowAllSuppliers BOOLEAN,
    IsFilterApplied BOOLEAN, AssessmentTypeID_LIST LONGTEXT)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText)
  SELECT UserID, c.ResponseID, c.SupplierID
    FROM (SELECT v.ResponseID, v.SupplierID, DENSE_RANK() OVER (ORDER BY n.NumChecks DESC, n.SupplierID) AS SupplierRank
            FROM vwResponseSupplierProduct v
            JOIN (SELECT w.SupplierID, COUNT(*) AS NumChecks FROM vwResponseSupplierProduct w
                   WHERE w.SupplierID IS NOT NULL AND w.EndDate BETWEEN DateFrom AND DateTo
                     AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(w.AssessmentTypeID, AssessmentTypeID_LIST) > 0)
                     AND (NOT COALESCE(IsFilterApplied, 0) OR (fnReportFilterPasses(UserID, 1, w.SupplierID) AND fnReportFilterPasses(UserID, 11, w.UserID)))
                   GROUP BY w.SupplierID) n ON n.SupplierID = v.SupplierID
           WHERE v.EndDate BETWEEN DateFrom AND DateTo
             AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(v.AssessmentTypeID, AssessmentTypeID_LIST) > 0)
             AND (NOT COALESCE(IsFilterApplied, 0) OR fnReportFilterPasses(UserID, 11, v.UserID))) c
   WHERE COALESCE(ShowAllSuppliers, 0) OR c.SupplierRank <= 10;
END//
-- One row per supplier; ReportFilterID/FilterText (a single legacy filter) only head the report.
CREATE OR REPLACE PROCEDURE RPT_SupplierComparison(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ShowAllSuppliers BOOLEAN,
    ReportFilterID INT, FilterText LONGTEXT, AssessmentTypeID_LIST LONGTEXT)
BEGIN
  SELECT s.SupplierID, s.SupplierCode, s.SupplierName, DateFrom, DateTo, COUNT(*) AS NumChecks,
         SUM(v.Actual_QAFlagID = 1) AS NumGreen, SUM(v.Actual_QAFlagID = 2) AS NumAmber, SUM(v.Actual_QAFlagID = 3) AS NumRed,
         ROUND(100 * SUM(v.Actual_QAFlagID = 1) / COUNT(*), 1) AS PercentGreen
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblSupplier s ON s.SupplierID = v.SupplierID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
   GROUP BY s.SupplierID, s.SupplierCode, s.SupplierName ORDER BY s.SupplierName;
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierComparison_SubChart(UserID INT, ShowAllSuppliers BOOLEAN)
BEGIN
  SELECT s.SupplierName, SUM(v.Actual_QAFlagID = 3) AS NumRed, SUM(v.Actual_QAFlagID = 2) AS NumAmber, SUM(v.Actual_QAFlagID = 1) AS NumGreen
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblSupplier s ON s.SupplierID = v.SupplierID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
   GROUP BY s.SupplierID, s.SupplierName ORDER BY s.SupplierName;
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierComparison_SubStockCode(UserID INT, ShowAllSuppliers BOOLEAN)
BEGIN
  SELECT v.SupplierID, sc.StockCode, sc.StockCodeDescription AS Product, COUNT(*) AS NumChecks, SUM(v.Actual_QAFlagID = 1) AS NumGreen,
         SUM(v.Actual_QAFlagID = 2) AS NumAmber, SUM(v.Actual_QAFlagID = 3) AS NumRed
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblStockCode sc ON sc.StockCodeID = v.StockCodeID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
   GROUP BY v.SupplierID, sc.StockCodeID, sc.StockCode, sc.StockCodeDescription ORDER BY v.SupplierID, sc.StockCode;
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierComparison_SubQuestions(UserID INT, ShowAllSuppliers BOOLEAN)
BEGIN
  SELECT CAST(ts.SelectedText AS SIGNED) AS SupplierID, q.QuestionText, COUNT(*) AS NumAnswers, SUM(rq.QAFlagID = 2) AS NumAmber, SUM(rq.QAFlagID = 3) AS NumRed
    FROM TEMP_Selected ts JOIN tblResponseQuestion rq ON rq.ResponseID = ts.SelectedID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
   GROUP BY ts.SelectedText, q.AssessmentQuestionID, q.QuestionText ORDER BY ts.SelectedText, SUM(rq.QAFlagID = 3) DESC, q.QuestionText;
END//

-- ---------- supplier benchmark (also the rejection summary's weekly chart) ----------
-- The chosen suppliers of a rejection summary go into TEMP_SelectedItem (none: every supplier selected).
CREATE OR REPLACE PROCEDURE RPT_SupplierBenchmark_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ShowAllSuppliers BOOLEAN,
    FilterApplied BOOLEAN, AssessmentTypeID_LIST LONGTEXT)
BEGIN
  DELETE FROM TEMP_SelectedItem WHERE TEMP_SelectedItem.UserID = UserID AND TEMP_SelectedItem.TransactionID IS NULL;
  CALL RPT_SupplierComparison_FillSelected(UserID, DateFrom, DateTo, ShowAllSuppliers, FilterApplied, AssessmentTypeID_LIST);
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierRejection_FillSelectedItem(UserID INT, FilterID_LIST LONGTEXT)
BEGIN
  DELETE FROM TEMP_SelectedItem WHERE TEMP_SelectedItem.UserID = UserID AND TEMP_SelectedItem.TransactionID IS NULL;
  INSERT INTO TEMP_SelectedItem (UserID, SelectedID)
  SELECT UserID, s.SupplierID FROM tblSupplier s WHERE FIND_IN_SET(s.SupplierID, REPLACE(COALESCE(FilterID_LIST, ''), ' ', '')) > 0;
END//
-- Per supplier and week (GroupBy 1; else month) of the selected checks, the SortBy figure (011 eSortBy) as ChartData.
CREATE OR REPLACE PROCEDURE RPT_SupplierBenchmark(UserID INT, SortBy INT, ShowAllSuppliers BOOLEAN, GroupBy INT)
BEGIN
  SELECT s.SupplierName, p.CheckWeek,
         CASE SortBy
           WHEN 1 THEN ROUND(100 * SUM(p.Actual_QAFlagID = 3) / COUNT(*), 2)
           WHEN 2 THEN SUM(p.Actual_QAFlagID = 3)
           WHEN 3 THEN ROUND(AVG(p.Actual_Score), 2)
           WHEN 4 THEN ROUND(100 * SUM(IF(p.Actual_QAFlagID = 3, p.QuantityReceived, 0)) / NULLIF(SUM(p.QuantityReceived), 0), 2)
           WHEN 5 THEN SUM(IF(p.Actual_QAFlagID = 3, p.QuantityReceived, 0))
           WHEN 6 THEN ROUND(100 * SUM(p.Actual_QAFlagID = 2) / COUNT(*), 2)
           WHEN 7 THEN SUM(p.Actual_QAFlagID = 2)
           WHEN 8 THEN ROUND(100 * SUM(IF(p.Actual_QAFlagID = 2, p.QuantityReceived, 0)) / NULLIF(SUM(p.QuantityReceived), 0), 2)
           WHEN 9 THEN SUM(IF(p.Actual_QAFlagID = 2, p.QuantityReceived, 0))
           WHEN 10 THEN ROUND(100 * SUM(p.QuantityRejected > 0) / COUNT(*), 2)
           WHEN 11 THEN SUM(p.QuantityRejected > 0)
           WHEN 12 THEN ROUND(100 * SUM(p.QuantityRejected) / NULLIF(SUM(p.QuantityReceived), 0), 2)
           ELSE SUM(p.QuantityRejected) END AS ChartData
    FROM (SELECT v.SupplierID, v.Actual_QAFlagID, v.Actual_Score, v.QuantityReceived, v.QuantityRejected,
                 IF(GroupBy = 1, DATE(v.EndDate) - INTERVAL WEEKDAY(v.EndDate) DAY, DATE(v.EndDate) - INTERVAL DAYOFMONTH(v.EndDate) - 1 DAY) AS CheckWeek
            FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID
           WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
             AND (NOT EXISTS (SELECT 1 FROM TEMP_SelectedItem i WHERE i.UserID = UserID AND i.TransactionID IS NULL)
                  OR v.SupplierID IN (SELECT i.SelectedID FROM TEMP_SelectedItem i WHERE i.UserID = UserID AND i.TransactionID IS NULL))) p
    JOIN tblSupplier s ON s.SupplierID = p.SupplierID
   GROUP BY s.SupplierID, s.SupplierName, p.CheckWeek ORDER BY s.SupplierName, p.CheckWeek;
END//

-- ---------- supplier rejection ----------
CREATE OR REPLACE PROCEDURE RPT_SupplierRejection_Summary(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentTypeID_LIST LONGTEXT)
BEGIN
  SELECT s.SupplierName, DateFrom, DateTo, COUNT(*) AS NumChecks, SUM(v.Actual_QAFlagID = 3) AS NumRed,
         ROUND(100 * SUM(v.Actual_QAFlagID = 3) / COUNT(*), 1) AS RedPer, SUM(v.Actual_QAFlagID = 2) AS NumAmber,
         COALESCE(SUM(v.QuantityReceived), 0) AS QuantityReceived, COALESCE(SUM(v.QuantityRejected), 0) AS QuantityRejected,
         ROUND(100 * SUM(v.QuantityRejected) / NULLIF(SUM(v.QuantityReceived), 0), 1) AS RejectVolumePer, ROUND(AVG(v.Actual_Score), 1) AS AveScore
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblSupplier s ON s.SupplierID = v.SupplierID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
   GROUP BY s.SupplierID, s.SupplierName ORDER BY RedPer DESC, s.SupplierName;
END//
-- The detail: the rejected (red) checks with a supplier in the period.
CREATE OR REPLACE PROCEDURE RPT_SupplierRejection_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), FilterApplied BOOLEAN,
    AssessmentTypeID_LIST LONGTEXT)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText)
  SELECT UserID, v.ResponseID, v.SupplierID
    FROM vwResponseSupplierProduct v
   WHERE v.SupplierID IS NOT NULL AND v.Actual_QAFlagID = 3 AND v.EndDate BETWEEN DateFrom AND DateTo
     AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(v.AssessmentTypeID, AssessmentTypeID_LIST) > 0)
     AND (NOT COALESCE(FilterApplied, 0) OR (fnReportFilterPasses(UserID, 1, v.SupplierID) AND fnReportFilterPasses(UserID, 11, v.UserID)));
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierRejection_Detail(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentTypeID_LIST LONGTEXT)
BEGIN
  SELECT s.SupplierName, v.ResponseID, v.EndDate AS CheckDate, a.AssessmentName, sc.StockCode, sc.StockCodeDescription AS Product,
         v.QuantityReceived, v.QuantityRejected, v.Actual_Score AS Score, v.Comments
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblSupplier s ON s.SupplierID = v.SupplierID
    LEFT JOIN tblAssessment a ON a.AssessmentID = v.AssessmentID LEFT JOIN tblStockCode sc ON sc.StockCodeID = v.StockCodeID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
   ORDER BY s.SupplierName, v.EndDate, v.ResponseID;
END//

-- ---------- shelf life ----------
-- The user's selected shelf-life checks (the checks in TEMP_Selected) with their product, sub-type, days by flag, days
-- out of spec and the weight question's first and last day weights; the rows land in TEMP_ShelfLifeCheck (per user).
CREATE TABLE IF NOT EXISTS TEMP_ShelfLifeCheck (
  UserID INT NOT NULL,
  ResponseID INT NOT NULL,
  EndDate DATETIME(3) NULL,
  SupplierID INT NULL,
  StockCodeID INT NULL,
  SubTypeID INT NULL,
  SubType VARCHAR(500) NULL,
  GreenDays INT NOT NULL,
  AmberDays INT NOT NULL,
  RedDays INT NOT NULL,
  FirstWeight DOUBLE NULL,
  LastWeight DOUBLE NULL,
  PRIMARY KEY (UserID, ResponseID)
)//
CREATE OR REPLACE PROCEDURE APP_ShelfLifeCheck_Fill(UserID INT, QuestionID INT)
BEGIN
  DELETE FROM TEMP_ShelfLifeCheck WHERE TEMP_ShelfLifeCheck.UserID = UserID;
  INSERT INTO TEMP_ShelfLifeCheck (UserID, ResponseID, EndDate, SupplierID, StockCodeID, SubTypeID, SubType, GreenDays, AmberDays, RedDays, FirstWeight, LastWeight)
  SELECT UserID, v.ResponseID, v.EndDate, v.SupplierID, v.StockCodeID, st.SourceID, st.Response,
         COALESCE(SUM(d.DayFlag = 1), 0), COALESCE(SUM(d.DayFlag = 2), 0), COALESCE(SUM(d.DayFlag = 3), 0),
         (SELECT s.Sample_Numeric FROM tblResponseQuestionSample s WHERE s.ResponseID = v.ResponseID AND s.AssessmentQuestionID = QuestionID ORDER BY s.SampleNo LIMIT 1),
         (SELECT s.Sample_Numeric FROM tblResponseQuestionSample s WHERE s.ResponseID = v.ResponseID AND s.AssessmentQuestionID = QuestionID ORDER BY s.SampleNo DESC LIMIT 1)
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID
    LEFT JOIN (SELECT h.ResponseID, MIN(h.SourceID) AS SourceID, MIN(h.Response) AS Response FROM tblResponseHeader h
                 JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID AND ah.DataLookupID = 24 GROUP BY h.ResponseID) st
           ON st.ResponseID = v.ResponseID
    LEFT JOIN (SELECT s.ResponseID, s.SampleNo, MAX(s.Recommended_QAFlagID) AS DayFlag FROM tblResponseQuestionSample s
                WHERE COALESCE(QuestionID, 0) = 0 OR s.AssessmentQuestionID = QuestionID GROUP BY s.ResponseID, s.SampleNo) d
           ON d.ResponseID = v.ResponseID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
   GROUP BY v.ResponseID, v.EndDate, v.SupplierID, v.StockCodeID, st.SourceID, st.Response;
END//
-- The shelf-life checks in the period of the product (0: any) and sub-type (0: any).
CREATE OR REPLACE PROCEDURE RPT_ShelfLifeAnalysis_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), StockCodeID INT,
    AssessmentSubTypeID INT, FilterApplied BOOLEAN)
BEGIN
  CALL RPT_ShelfLifeComparison_FillSelected(UserID, DateFrom, DateTo, AssessmentSubTypeID, IF(COALESCE(StockCodeID, 0) = 0, NULL, StockCodeID), 1,
                                            NULL, NULL, FilterApplied);
END//
CREATE OR REPLACE PROCEDURE RPT_ShelfLifeAnalysis_Summary(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), StockCodeID INT,
    AssessmentSubTypeID INT, QuestionID INT)
BEGIN
  CALL APP_ShelfLifeCheck_Fill(UserID, QuestionID);
  SELECT MIN(sc.StockCode) AS StockCode, MIN(sc.StockCodeDescription) AS Product, MIN(c.SubType) AS AssessmentSubType, DateFrom, DateTo,
         COUNT(*) AS NumChecks, ROUND(AVG(c.GreenDays), 1) AS AvgGreenDays, ROUND(AVG(c.AmberDays), 1) AS AvgAmberDays,
         ROUND(AVG(c.RedDays), 1) AS AvgRedDays, ROUND(AVG(c.AmberDays + c.RedDays), 1) AS AvgDaysOutOfSpec,
         AVG(c.FirstWeight) AS AvgDUDateWeight, AVG(c.LastWeight) AS AvgDepotDateWeight, AVG(c.FirstWeight - c.LastWeight) AS AvgWeightLoss
    FROM TEMP_ShelfLifeCheck c LEFT JOIN tblStockCode sc ON sc.StockCodeID = c.StockCodeID
   WHERE c.UserID = UserID
  HAVING COUNT(*) > 0;
END//
-- The chart: per supplier, the checks' average green, amber and red days.
CREATE OR REPLACE PROCEDURE RPT_ShelfLifeAnalysis(UserID INT, QuestionID INT)
BEGIN
  SELECT COALESCE(s.SupplierName, '(no supplier)') AS GroupByText, ROUND(AVG(c.GreenDays), 1) AS GreenDays,
         ROUND(AVG(c.AmberDays), 1) AS AmberDays, ROUND(AVG(c.RedDays), 1) AS RedDays
    FROM TEMP_ShelfLifeCheck c LEFT JOIN tblSupplier s ON s.SupplierID = c.SupplierID
   WHERE c.UserID = UserID
   GROUP BY c.SupplierID, s.SupplierName ORDER BY GroupByText;
END//
-- The checks with red days.
CREATE OR REPLACE PROCEDURE RPT_ShelfLifeAnalysis_Rejection(UserID INT, QuestionID INT)
BEGIN
  SELECT c.ResponseID, c.EndDate AS CheckDate, s.SupplierName AS Supplier, sc.StockCode, c.GreenDays, c.AmberDays, c.RedDays
    FROM TEMP_ShelfLifeCheck c LEFT JOIN tblSupplier s ON s.SupplierID = c.SupplierID LEFT JOIN tblStockCode sc ON sc.StockCodeID = c.StockCodeID
   WHERE c.UserID = UserID AND c.RedDays > 0
   ORDER BY c.EndDate, c.ResponseID;
END//
-- ProductComparison 1: the products (StockCodeID_List; empty: any) of one sub-type (AssessmentSubTypeID; 0: any);
-- 0: the sub-types (SubType_List; empty: any) of one product (StockCodeID).
CREATE OR REPLACE PROCEDURE RPT_ShelfLifeComparison_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentSubTypeID INT,
    StockCodeID_List LONGTEXT, ProductComparison BOOLEAN, StockCodeID INT, SubType_List LONGTEXT, FilterApplied BOOLEAN)
BEGIN
  DECLARE stockCodes LONGTEXT DEFAULT REPLACE(COALESCE(IF(COALESCE(ProductComparison, 1), StockCodeID_List, NULLIF(StockCodeID, 0)), ''), ' ', '');
  DECLARE subTypes LONGTEXT DEFAULT REPLACE(COALESCE(IF(COALESCE(ProductComparison, 1), NULLIF(AssessmentSubTypeID, 0), SubType_List), ''), ' ', '');
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText)
  SELECT UserID, v.ResponseID, v.StockCodeID
    FROM vwResponseSupplierProduct v JOIN tblAssessmentType t ON t.AssessmentTypeID = v.AssessmentTypeID AND t.AssessmentFormatID = 2
   WHERE v.EndDate BETWEEN DateFrom AND DateTo
     AND (stockCodes IN ('', '0') OR FIND_IN_SET(v.StockCodeID, stockCodes) > 0)
     AND (subTypes IN ('', '0') OR EXISTS (SELECT 1 FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
                                            WHERE h.ResponseID = v.ResponseID AND ah.DataLookupID = 24 AND FIND_IN_SET(h.SourceID, subTypes) > 0))
     AND (NOT COALESCE(FilterApplied, 0) OR (fnReportFilterPasses(UserID, 1, v.SupplierID) AND fnReportFilterPasses(UserID, 11, v.UserID)))
   ORDER BY v.EndDate;
END//
-- One row per product (ProductComparison 1) or sub-type (0).
CREATE OR REPLACE PROCEDURE RPT_ShelfLifeComparison_Summary(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), SubType_List LONGTEXT,
    StockCodeID_List LONGTEXT, ProductComparison BOOLEAN)
BEGIN
  CALL APP_ShelfLifeCheck_Fill(UserID, 0);
  SELECT IF(COALESCE(ProductComparison, 1), MIN(sc.StockCodeDescription), MIN(c.SubType)) AS Description, MIN(sc.StockCode) AS StockCode,
         MIN(c.SubType) AS AssessmentSubType, DateFrom, DateTo, COUNT(*) AS NumChecks, ROUND(AVG(c.GreenDays), 1) AS AvgGreenDays,
         ROUND(AVG(c.AmberDays), 1) AS AvgAmberDays, ROUND(AVG(c.RedDays), 1) AS AvgRedDays, ROUND(AVG(c.AmberDays + c.RedDays), 1) AS AvgDaysOutOfSpec
    FROM TEMP_ShelfLifeCheck c LEFT JOIN tblStockCode sc ON sc.StockCodeID = c.StockCodeID
   WHERE c.UserID = UserID
   GROUP BY IF(COALESCE(ProductComparison, 1), c.StockCodeID, c.SubTypeID)
   ORDER BY Description;
END//
-- The chart: per product, sub-type and period (ReportBy 1 day, 2 week, 3 month; CheckDate the period's first check day)
-- the average days out of spec.
CREATE OR REPLACE PROCEDURE RPT_ShelfLifeComparison(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), SubType_List LONGTEXT,
    StockCodeID_List LONGTEXT, ReportBy INT)
BEGIN
  CALL APP_ShelfLifeCheck_Fill(UserID, 0);
  SELECT MIN(sc.StockCodeDescription) AS Description, COALESCE(MIN(c.SubType), '') AS AssessmentSubType, MIN(DATE(c.EndDate)) AS CheckDate,
         ROUND(AVG(c.AmberDays + c.RedDays), 1) AS AvgDaysOutOfSpec
    FROM TEMP_ShelfLifeCheck c LEFT JOIN tblStockCode sc ON sc.StockCodeID = c.StockCodeID
   WHERE c.UserID = UserID
   GROUP BY c.StockCodeID, c.SubTypeID,
            CASE ReportBy WHEN 2 THEN DATE(c.EndDate) - INTERVAL DAYOFWEEK(c.EndDate) - 1 DAY
                          WHEN 3 THEN DATE(c.EndDate) - INTERVAL DAYOFMONTH(c.EndDate) - 1 DAY
                          ELSE DATE(c.EndDate) END
   ORDER BY Description, AssessmentSubType, CheckDate;
END//

-- ---------- purchase-order summary (Excel export) ----------
-- The purchase orders of the completed checks made between the dates.
CREATE OR REPLACE PROCEDURE QRY_Response_GetPOList(UserID INT, StartDate DATETIME(3), EndDate DATETIME(3))
BEGIN
  SELECT h.Response AS PO
    FROM tblResponse r JOIN tblResponseHeader h ON h.ResponseID = r.ResponseID
    JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID AND ah.SourceObjectColumn = 'PO'
   WHERE r.Deleted = 0 AND r.ResponseStatus = 1 AND r.EndDate BETWEEN StartDate AND EndDate AND COALESCE(h.Response, '') <> ''
   GROUP BY h.Response ORDER BY MIN(r.EndDate), h.Response;
END//
-- The POs (comma list) in five result sets: the POs, their items (products), their checks, the checks' pictures (kept in
-- the database or only in Lanvalor Storage) and the report logo (none kept: no row).
CREATE OR REPLACE PROCEDURE RPT_PO_Summary_Excel_Export(UserID INT, POList LONGTEXT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS tmpPOCheck;
  CREATE TEMPORARY TABLE tmpPOCheck AS
  SELECT MIN(h.Response) AS PO, v.ResponseID, v.AssessmentID, v.UserID, v.EndDate, v.SupplierID, v.StockCodeID, v.Actual_QAFlagID,
         v.Actual_Score, v.QuantityReceived, v.QuantityRejected, v.Comments
    FROM vwResponseSupplierProduct v JOIN tblResponseHeader h ON h.ResponseID = v.ResponseID
    JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID AND ah.SourceObjectColumn = 'PO'
   WHERE FIND_IN_SET(h.Response, COALESCE(POList, '')) > 0
   GROUP BY v.ResponseID;
  SELECT c.PO, MIN(s.SupplierName) AS Supplier, COUNT(*) AS Checks, MIN(c.EndDate) AS `First Check`, MAX(c.EndDate) AS `Last Check`,
         SUM(c.Actual_QAFlagID = 3) > 0 AS Rejected
    FROM tmpPOCheck c LEFT JOIN tblSupplier s ON s.SupplierID = c.SupplierID GROUP BY c.PO ORDER BY c.PO;
  SELECT c.PO, sc.StockCode AS `Stock Code`, sc.StockCodeDescription AS Product, COUNT(*) AS Checks,
         SUM(c.QuantityReceived) AS `Qty Received`, SUM(c.QuantityRejected) AS `Qty Rejected`
    FROM tmpPOCheck c LEFT JOIN tblStockCode sc ON sc.StockCodeID = c.StockCodeID
   GROUP BY c.PO, c.StockCodeID, sc.StockCode, sc.StockCodeDescription ORDER BY c.PO, sc.StockCode;
  SELECT c.PO, c.ResponseID AS `Check No`, c.EndDate AS `Check Date`, a.AssessmentName AS `Check`, sc.StockCode AS `Stock Code`,
         u.FullName AS `User`, f.QAFlag AS `QC Flag`, c.Actual_Score AS Score, c.QuantityReceived AS `Qty Received`,
         c.QuantityRejected AS `Qty Rejected`, c.QuantityRejected / NULLIF(c.QuantityReceived, 0) AS `Rejected %`, c.Comments
    FROM tmpPOCheck c LEFT JOIN tblAssessment a ON a.AssessmentID = c.AssessmentID LEFT JOIN tblStockCode sc ON sc.StockCodeID = c.StockCodeID
    LEFT JOIN tblUser u ON u.UserID = c.UserID LEFT JOIN tblQAFlag f ON f.QAFlagID = c.Actual_QAFlagID
   ORDER BY c.PO, c.EndDate, c.ResponseID;
  SELECT c.ResponseID, t.AttachmentID, t.AttachmentTitle, t.AttachmentFileName, t.Attachment, t.LanvalorStorageId
    FROM tmpPOCheck c JOIN tblAttachment t ON t.AttachmentSourceID = 1 AND t.SourceObjectID = c.ResponseID AND t.Deleted = 0
   WHERE LOWER(t.AttachmentFileName) REGEXP '\\.(jpe?g|png|gif|bmp)$'
   ORDER BY c.ResponseID, t.AttachmentID;
  SELECT t.Attachment FROM tblAttachment t WHERE 1 = 0;
  DROP TEMPORARY TABLE IF EXISTS tmpPOCheck;
END//
DELIMITER ;
