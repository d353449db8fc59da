-- The product profile (clsProductProfileReport, frmPrintProductProfile) and supplier profile (clsSupplierProfileReport,
-- frmPrintSupplierProfile) reports: *_FillSelected puts the completed checks of the product / supplier in the period
-- (of the chosen check types) into the user's TEMP_Selected; the report, its flag chart, stock codes, questions and
-- latest rejections are read from there. A type list of '' / '0' / NULL means every type.
DELIMITER //
CREATE OR REPLACE PROCEDURE RPT_ProductProfile_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ReportOn INT,
    ProductID INT, ProductText VARCHAR(200), FilterApplied BOOLEAN, AssessmentTypeID_LIST LONGTEXT, Offline BOOLEAN)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText)
  SELECT UserID, v.ResponseID, sc.StockCode
    FROM vwResponseSupplierProduct v JOIN tblStockCode sc ON sc.StockCodeID = v.StockCodeID
   WHERE v.EndDate BETWEEN DateFrom AND DateTo
     AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(v.AssessmentTypeID, AssessmentTypeID_LIST) > 0)
     AND (IF(COALESCE(ProductID, 0) > 0, sc.StockCodeID = ProductID, sc.StockCode = ProductText))
     AND (NOT COALESCE(FilterApplied, 0) OR (fnReportFilterPasses(UserID, 1, v.SupplierID) AND fnReportFilterPasses(UserID, 11, v.UserID)))
   ORDER BY v.EndDate;
END//
CREATE OR REPLACE PROCEDURE RPT_ProductProfile(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ReportOn INT, ProductText VARCHAR(200),
    ReportFilterID INT, FilterText LONGTEXT, ReportFilter2ID INT, FilterText2 LONGTEXT, AssessmentTypeID_LIST LONGTEXT, Offline BOOLEAN)
BEGIN
  SELECT ProductText AS Product, MIN(sc.StockCodeDescription) AS ProductDescription, DateFrom, DateTo,
         CONCAT_WS('; ', NULLIF(FilterText, ''), NULLIF(FilterText2, '')) AS FilterText,
         COUNT(v.ResponseID) AS NumChecks, SUM(v.Actual_QAFlagID = 1) AS NumGreen, SUM(v.Actual_QAFlagID = 2) AS NumAmber,
         SUM(v.Actual_QAFlagID = 3) AS NumRed, ROUND(100 * SUM(v.Actual_QAFlagID = 1) / NULLIF(COUNT(v.ResponseID), 0), 1) AS PercentGreen
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID
    LEFT JOIN tblStockCode sc ON sc.StockCodeID = v.StockCodeID
   WHERE ts.UserID = UserID;
END//
CREATE OR REPLACE PROCEDURE RPT_ProductProfile_SubChart(UserID INT, Offline BOOLEAN)
BEGIN
  SELECT f.QAFlag, COUNT(*) AS NumChecks
    FROM TEMP_Selected ts JOIN tblResponse r ON r.ResponseID = ts.SelectedID JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID
   WHERE ts.UserID = UserID GROUP BY f.QAFlagID, f.QAFlag ORDER BY f.QAFlagID;
END//
CREATE OR REPLACE PROCEDURE RPT_ProductProfile_SubStockCode(UserID INT, Offline BOOLEAN)
BEGIN
  SELECT sc.StockCode, sc.StockCodeDescription AS Product, COUNT(*) AS NumChecks, SUM(v.Actual_QAFlagID = 1) AS NumGreen,
         SUM(v.Actual_QAFlagID = 2) AS NumAmber, SUM(v.Actual_QAFlagID = 3) AS NumRed
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblStockCode sc ON sc.StockCodeID = v.StockCodeID
   WHERE ts.UserID = UserID GROUP BY sc.StockCodeID, sc.StockCode, sc.StockCodeDescription ORDER BY sc.StockCode;
END//
CREATE OR REPLACE PROCEDURE RPT_ProductProfile_SubQuestions(UserID INT, Offline BOOLEAN)
BEGIN
  SELECT q.QuestionText, COUNT(*) AS NumAnswers, SUM(rq.QAFlagID = 2) AS NumAmber, SUM(rq.QAFlagID = 3) AS NumRed
    FROM TEMP_Selected ts JOIN tblResponseQuestion rq ON rq.ResponseID = ts.SelectedID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
   WHERE ts.UserID = UserID GROUP BY q.AssessmentQuestionID, q.QuestionText ORDER BY SUM(rq.QAFlagID = 3) DESC, q.QuestionText;
END//
-- The latest RejectionCount checks flagged red.
CREATE OR REPLACE PROCEDURE RPT_ProductProfile_SubRejections(UserID INT, RejectionCount INT, Offline BOOLEAN)
BEGIN
  SELECT v.ResponseID, v.EndDate, s.SupplierName AS Supplier, sc.StockCode, f.QAFlag, v.Comments
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblQAFlag f ON f.QAFlagID = v.Actual_QAFlagID
    LEFT JOIN tblSupplier s ON s.SupplierID = v.SupplierID LEFT JOIN tblStockCode sc ON sc.StockCodeID = v.StockCodeID
   WHERE ts.UserID = UserID AND v.Actual_QAFlagID = 3
   ORDER BY v.EndDate DESC LIMIT RejectionCount;
END//

-- Supplier profile: the check types chosen are in TEMP_SelectedItem (the report's TransactionID); the checks in TEMP_Selected.
CREATE OR REPLACE PROCEDURE RPT_SupplierProfile_FillSelected(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), SupplierID INT,
    Offline BOOLEAN, TransactionID CHAR(36))
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID = TransactionID;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText, TransactionID)
  SELECT UserID, v.ResponseID, NULL, TransactionID
    FROM vwResponseSupplierProduct v
   WHERE v.SupplierID = SupplierID AND v.EndDate BETWEEN DateFrom AND DateTo
     AND (NOT EXISTS (SELECT 1 FROM TEMP_SelectedItem i WHERE i.UserID = UserID AND i.TransactionID = TransactionID AND i.SelectedID > 0)
          OR v.AssessmentTypeID IN (SELECT i.SelectedID FROM TEMP_SelectedItem i WHERE i.UserID = UserID AND i.TransactionID = TransactionID))
   ORDER BY v.EndDate;
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierProfile(UserID INT, SupplierID INT, DateFrom DATETIME(3), DateTo DATETIME(3), Offline BOOLEAN,
    AssessmentTypeID_LIST LONGTEXT, TransactionID CHAR(36))
BEGIN
  SELECT s.SupplierCode, s.SupplierName AS Supplier, DateFrom, DateTo,
         COUNT(v.ResponseID) AS NumChecks, COALESCE(SUM(v.Actual_QAFlagID = 1), 0) AS NumGreen, COALESCE(SUM(v.Actual_QAFlagID = 2), 0) AS NumAmber,
         COALESCE(SUM(v.Actual_QAFlagID = 3), 0) AS NumRed, ROUND(100 * SUM(v.Actual_QAFlagID = 1) / NULLIF(COUNT(v.ResponseID), 0), 1) AS PercentGreen
    FROM tblSupplier s
    LEFT JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.TransactionID = TransactionID
    LEFT JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID
   WHERE s.SupplierID = SupplierID
   GROUP BY s.SupplierID, s.SupplierCode, s.SupplierName;
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierProfile_SubChart(UserID INT, Offline BOOLEAN, TransactionID CHAR(36))
BEGIN
  SELECT f.QAFlag, COUNT(*) AS NumChecks
    FROM TEMP_Selected ts JOIN tblResponse r ON r.ResponseID = ts.SelectedID JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID
   WHERE ts.UserID = UserID AND ts.TransactionID = TransactionID GROUP BY f.QAFlagID, f.QAFlag ORDER BY f.QAFlagID;
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierProfile_SubStockCode(UserID INT, Offline BOOLEAN, TransactionID CHAR(36))
BEGIN
  SELECT sc.StockCode, sc.StockCodeDescription AS Product, COUNT(*) AS NumChecks, SUM(v.Actual_QAFlagID = 1) AS NumGreen,
         SUM(v.Actual_QAFlagID = 2) AS NumAmber, SUM(v.Actual_QAFlagID = 3) AS NumRed
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblStockCode sc ON sc.StockCodeID = v.StockCodeID
   WHERE ts.UserID = UserID AND ts.TransactionID = TransactionID
   GROUP BY sc.StockCodeID, sc.StockCode, sc.StockCodeDescription ORDER BY sc.StockCode;
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierProfile_SubQuestions(UserID INT, Offline BOOLEAN, TransactionID CHAR(36))
BEGIN
  SELECT q.QuestionText, COUNT(*) AS NumAnswers, SUM(rq.QAFlagID = 2) AS NumAmber, SUM(rq.QAFlagID = 3) AS NumRed
    FROM TEMP_Selected ts JOIN tblResponseQuestion rq ON rq.ResponseID = ts.SelectedID
    JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = rq.AssessmentQuestionID
   WHERE ts.UserID = UserID AND ts.TransactionID = TransactionID
   GROUP BY q.AssessmentQuestionID, q.QuestionText ORDER BY SUM(rq.QAFlagID = 3) DESC, q.QuestionText;
END//
CREATE OR REPLACE PROCEDURE RPT_SupplierProfile_SubRejections(UserID INT, Offline BOOLEAN, RejectionCount INT, TransactionID CHAR(36))
BEGIN
  SELECT v.ResponseID, v.EndDate, sc.StockCode, sc.StockCodeDescription AS Product, f.QAFlag, v.Comments
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct v ON v.ResponseID = ts.SelectedID JOIN tblQAFlag f ON f.QAFlagID = v.Actual_QAFlagID
    LEFT JOIN tblStockCode sc ON sc.StockCodeID = v.StockCodeID
   WHERE ts.UserID = UserID AND ts.TransactionID = TransactionID AND v.Actual_QAFlagID = 3
   ORDER BY v.EndDate DESC LIMIT RejectionCount;
END//
-- The suppliers with checks (frmPrintSupplierProfile's list).
CREATE OR REPLACE PROCEDURE PM_QRY_Supplier_InCheckCombo(UserID INT, Offline BOOLEAN)
BEGIN
  SELECT s.SupplierID, s.SupplierName FROM tblSupplier s
   WHERE EXISTS (SELECT 1 FROM vwResponseSupplierProduct v WHERE v.SupplierID = s.SupplierID) ORDER BY s.SupplierName;
END//
-- Stock codes, for the product profile's "Stock Code" report filter.
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_StockCodeList(UserID INT)
BEGIN
  SELECT sc.StockCodeID, sc.StockCode FROM tblStockCode sc WHERE sc.Deleted = 0 ORDER BY sc.StockCode;
END//
DELIMITER ;
