-- The AQC summary comparison (frmPrintAQCSummaryComparison, clsAQCSummaryComparisonReport): for one AQC check, up to
-- four supplier/location pairs (the user's TEMP_ResponseHeader) side by side, each with its checks in the period
-- counted by flag. A check's location is that of the user who made it; its supplier its supplier header answer.
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_Assessment_ActiveCombo(UserID INT, AssessmentTypeID INT)
BEGIN
  SELECT a.AssessmentID, a.AssessmentName FROM tblAssessment a
   WHERE a.AssessmentTypeID = AssessmentTypeID AND a.Active = 1 ORDER BY a.AssessmentName;
END//
CREATE OR REPLACE PROCEDURE DEL_TEMP_ResponseHeader(UserID INT)
BEGIN
  DELETE FROM TEMP_ResponseHeader WHERE TEMP_ResponseHeader.UserID = UserID;
END//
CREATE OR REPLACE PROCEDURE APP_TEMP_ResponseHeader(UserID INT, AssessmentHeaderID INT, Header_SourceID INT, Header_Text VARCHAR(500),
    AssessmentTargetTypeID INT, SourceObjectID INT, SourceObjectText VARCHAR(500))
BEGIN
  INSERT INTO TEMP_ResponseHeader (UserID, AssessmentHeaderID, Header_SourceID, Header_Text, AssessmentTargetTypeID, SourceObjectID, SourceObjectText)
  VALUES (UserID, AssessmentHeaderID, Header_SourceID, Header_Text, AssessmentTargetTypeID, SourceObjectID, SourceObjectText);
END//
-- The supplier/location pairs the check was made for in the period, to choose from (Select ticked by the user).
CREATE OR REPLACE PROCEDURE QRY_SupplierResponse_AQCSupplierLocation(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentID INT)
BEGIN
  DECLARE notSelected BOOLEAN DEFAULT FALSE;             -- typed, so the screen's tick column is a True/False one
  SELECT notSelected AS `Select`, s.SupplierName, l.LocationName, COUNT(*) AS NumChecks, l.LocationID, s.SupplierID
    FROM vwResponseSupplierProduct v JOIN tblUser u ON u.UserID = v.UserID JOIN tblLocation l ON l.LocationID = u.LocationID
    JOIN tblSupplier s ON s.SupplierID = v.SupplierID
   WHERE v.AssessmentID = AssessmentID AND v.EndDate BETWEEN DateFrom AND DateTo
   GROUP BY s.SupplierID, s.SupplierName, l.LocationID, l.LocationName ORDER BY s.SupplierName, l.LocationName;
END//
CREATE OR REPLACE PROCEDURE RPT_Comparison_AQCSummary_FillSelected(UserID INT, AssessmentID INT, DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText)
  SELECT UserID, v.ResponseID, t.AssessmentHeaderID
    FROM TEMP_ResponseHeader t JOIN vwResponseSupplierProduct v ON v.SupplierID = t.AssessmentTargetTypeID
    JOIN tblUser u ON u.UserID = v.UserID AND u.LocationID = t.Header_SourceID
   WHERE t.UserID = UserID AND v.AssessmentID = AssessmentID AND v.EndDate BETWEEN DateFrom AND DateTo;
END//
CREATE OR REPLACE PROCEDURE RPT_Comparison_AQCSummary(UserID INT, AssessmentID INT, DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  SELECT t.AssessmentHeaderID AS PairNo, s.SupplierName AS Supplier, l.LocationName AS Location, a.AssessmentName,
         COUNT(r.ResponseID) AS NumChecks, COALESCE(SUM(r.Actual_QAFlagID = 1), 0) AS NumGreen, COALESCE(SUM(r.Actual_QAFlagID = 2), 0) AS NumAmber,
         COALESCE(SUM(r.Actual_QAFlagID = 3), 0) AS NumRed, ROUND(100 * SUM(r.Actual_QAFlagID = 1) / NULLIF(COUNT(r.ResponseID), 0), 1) AS PercentGreen
    FROM TEMP_ResponseHeader t JOIN tblSupplier s ON s.SupplierID = t.AssessmentTargetTypeID JOIN tblLocation l ON l.LocationID = t.Header_SourceID
    LEFT JOIN tblAssessment a ON a.AssessmentID = AssessmentID
    LEFT JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.TransactionID IS NULL AND ts.SelectedText = t.AssessmentHeaderID
    LEFT JOIN tblResponse r ON r.ResponseID = ts.SelectedID
   WHERE t.UserID = UserID
   GROUP BY t.AssessmentHeaderID, s.SupplierName, l.LocationName, a.AssessmentName ORDER BY t.AssessmentHeaderID;
END//
DELIMITER ;
