-- Each check with the supplier and product (stock code) it was made on: its header answers to the supplier (system
-- look-up 1) and stock code (2) look-ups, else the assessment's own stock code. The profile reports read it.
-- TEMPTABLE: merged into a procedure's query that joins a table on SupplierID/StockCodeID and groups by that table's
-- columns, the view makes MariaDB 10.11 return no rows from the procedure's second call in a session onwards.
CREATE OR REPLACE ALGORITHM=TEMPTABLE VIEW vwResponseSupplierProduct AS
SELECT r.ResponseID, r.AssessmentTypeID, r.AssessmentID, r.UserID, r.StartDate, r.EndDate, r.Actual_QAFlagID, r.Actual_Score, r.Comments,
       r.QuantityReceived, r.QuantityRejected,
       (SELECT MIN(h.SourceID) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
         WHERE h.ResponseID = r.ResponseID AND ah.DataLookupID = 1) AS SupplierID,
       COALESCE((SELECT MIN(h.SourceID) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
                  WHERE h.ResponseID = r.ResponseID AND ah.DataLookupID = 2),
                (SELECT a.StockCodeID FROM tblAssessment a WHERE a.AssessmentID = r.AssessmentID)) AS StockCodeID
  FROM tblResponse r
 WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1;
