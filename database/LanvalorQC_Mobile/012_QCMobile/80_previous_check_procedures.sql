-- QC Mobile (012) previous checks (frmAssessment tabPrevious): reloading one, copying and deleting it.
DELIMITER //
-- clsResponse.GetAssessmentHeader (a saved check): its header answers, as typed values (Header_Text is the text shown).
CREATE OR REPLACE PROCEDURE QRY_ResponseHeader_List(ResponseID INT)
BEGIN
  SELECT h.ResponseHeaderID, h.AssessmentHeaderID, h.Response AS Header_Text, h.SourceID AS Header_SourceID,
         h.Header_Boolean, h.Header_Date, h.Header_Numeric
    FROM tblResponseHeader h WHERE h.ResponseID = ResponseID ORDER BY h.AssessmentHeaderID;
END//
-- The same for a copy of the check: only the header rows its type lets be copied (AllowCopy).
CREATE OR REPLACE PROCEDURE QRY_ResponseHeader_List_Copy(ResponseID INT)
BEGIN
  SELECT h.ResponseHeaderID, h.AssessmentHeaderID, h.Response AS Header_Text, h.SourceID AS Header_SourceID,
         h.Header_Boolean, h.Header_Date, h.Header_Numeric
    FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
   WHERE h.ResponseID = ResponseID AND ah.AllowCopy = 1 ORDER BY h.AssessmentHeaderID;
END//
-- clsResponse.GetAssessmentQuestions (a saved check): its answers, typed, with score, flag and comments (SampleNo is
-- for shelf-life checks, which keep one set of answers per day; these checks keep one).
CREATE OR REPLACE PROCEDURE QRY_ResponseQuestion_List(ResponseID INT, SampleNo INT)
BEGIN
  SELECT q.ResponseQuestionID, q.AssessmentQuestionID, q.Response AS Response_Text, q.SourceID AS Response_SourceID,
         q.Response_Boolean, q.Response_Date, q.Response_Numeric, q.Score, q.QAFlagID AS Recommended_QAFlagID,
         q.QuestionComment AS QuestionComments, r.Comments
    FROM tblResponseQuestion q JOIN tblResponse r ON r.ResponseID = q.ResponseID
   WHERE q.ResponseID = ResponseID ORDER BY q.AssessmentQuestionID;
END//
-- clsResponse.GetLastResponseID (copy a header from the header tab): the latest check of the type.
CREATE OR REPLACE PROCEDURE QRY_Response_GetLastResponseID(AssessmentTypeID INT)
BEGIN
  SELECT r.ResponseID FROM tblResponse r WHERE r.AssessmentTypeID = AssessmentTypeID AND r.Deleted = 0
   ORDER BY r.StartDate DESC, r.ResponseID DESC LIMIT 1;
END//
-- frmHeaderLookup (find a header record): the check type's find screens, and the command of one.
CREATE OR REPLACE PROCEDURE QRY_HeaderLookup_Combo(AssessmentTypeID INT)
BEGIN
  SELECT l.HeaderLookupID, l.HeaderLookupName FROM tblHeaderLookup l WHERE l.AssessmentTypeID = AssessmentTypeID
   ORDER BY l.HeaderLookupName;
END//
CREATE OR REPLACE PROCEDURE QRY_HeaderLookup_SourceCommand(HeaderLookupID INT)
BEGIN
  SELECT l.SourceCommand FROM tblHeaderLookup l WHERE l.HeaderLookupID = HeaderLookupID;
END//
-- The "Supplier stock" find screen: each supplier with each stock code (a supplier sends any of them).
CREATE OR REPLACE PROCEDURE QRY_HeaderLookup_SupplierStock(AssessmentTypeID INT, UserID INT)
BEGIN
  SELECT s.SupplierName AS Supplier, c.StockCode, c.StockCodeDescription AS Description,
         s.SupplierID AS Lookup_SupplierID, c.StockCodeID AS Lookup_StockCodeID
    FROM tblSupplier s CROSS JOIN tblStockCode c ORDER BY s.SupplierName, c.StockCode;
END//
DELIMITER ;
