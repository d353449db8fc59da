-- 003 Lanvalor.QC.Cust.Flamingo (customer Flamingo): the trace AWB report (frmPrintTraceReport, clsTraceReport).
-- The AWB (air waybill, the supplier reference) and the supplier of a check are its header answers: the header row
-- whose DataLookupID is 1 (supplier lookup) holds the supplier (SourceID = SupplierID), the one captioned 'AWB' the AWB.
DELIMITER //
-- The AWBs of checks carried out between DateFrom and DateTo (end of day), for one supplier or (NULL) all.
CREATE OR REPLACE PROCEDURE CUST_FH_QRY_SupplierRef_SupplierCombo(SupplierID INT, DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  SELECT DISTINCT awb.Response AS SupplierRef
    FROM tblResponse r
    JOIN tblResponseHeader awb ON awb.ResponseID = r.ResponseID
    JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = awb.AssessmentHeaderID AND ah.HeaderText = 'AWB'
   WHERE r.Deleted = 0 AND r.StartDate BETWEEN DateFrom AND DateTo AND COALESCE(awb.Response, '') <> ''
     AND (SupplierID IS NULL OR EXISTS (SELECT 1 FROM tblResponseHeader sh
                                          JOIN tblAssessmentHeader sah ON sah.AssessmentHeaderID = sh.AssessmentHeaderID AND sah.DataLookupID = 1
                                         WHERE sh.ResponseID = r.ResponseID AND sh.SourceID = SupplierID))
   ORDER BY SupplierRef;
END//
-- The suppliers whose checks carry the AWB.
CREATE OR REPLACE PROCEDURE CUST_FH_QRY_Supplier_SupplierRefCombo(SupplierRef VARCHAR(500))
BEGIN
  SELECT DISTINCT s.SupplierID, s.SupplierName
    FROM tblResponse r
    JOIN tblResponseHeader awb ON awb.ResponseID = r.ResponseID
    JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = awb.AssessmentHeaderID AND ah.HeaderText = 'AWB'
    JOIN tblResponseHeader sh ON sh.ResponseID = r.ResponseID
    JOIN tblAssessmentHeader sah ON sah.AssessmentHeaderID = sh.AssessmentHeaderID AND sah.DataLookupID = 1
    JOIN tblSupplier s ON s.SupplierID = sh.SourceID
   WHERE r.Deleted = 0 AND awb.Response = SupplierRef
   ORDER BY s.SupplierName;
END//
-- clsTraceReport: every check on the AWB, for one supplier or (0, the "All" item) every supplier on it.
CREATE OR REPLACE PROCEDURE CUST_FH_RPT_TraceReport(UserID INT, SupplierID INT, SupplierRef VARCHAR(500))
BEGIN
  SELECT r.ResponseID, awb.Response AS SupplierRef, s.SupplierID, s.SupplierName, r.StartDate AS ResponseDate,
         t.AssessmentTypeName, a.AssessmentName, sc.StockCode, r.QuantityChecked AS QtyChecked,
         r.Actual_Score AS Score, r.Actual_QAFlagID AS QAFlagID, f.QAFlag, u.FullName
    FROM tblResponse r
    JOIN tblResponseHeader awb ON awb.ResponseID = r.ResponseID
    JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = awb.AssessmentHeaderID AND ah.HeaderText = 'AWB'
    JOIN tblResponseHeader sh ON sh.ResponseID = r.ResponseID
    JOIN tblAssessmentHeader sah ON sah.AssessmentHeaderID = sh.AssessmentHeaderID AND sah.DataLookupID = 1
    JOIN tblSupplier s ON s.SupplierID = sh.SourceID
    JOIN tblAssessmentType t ON t.AssessmentTypeID = r.AssessmentTypeID
    JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID
    LEFT JOIN tblStockCode sc ON sc.StockCodeID = a.StockCodeID
    LEFT JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID
    LEFT JOIN tblUser u ON u.UserID = r.UserID
   WHERE r.Deleted = 0 AND awb.Response = SupplierRef AND (COALESCE(SupplierID, 0) = 0 OR s.SupplierID = SupplierID)
   ORDER BY s.SupplierName, r.StartDate;
END//
DELIMITER ;
