-- QC Mobile (012) check screen (frmAssessment, through 011 clsResponse, clsDataLookup, clsAssessmentAdmin): the check type,
-- its header rows, guidance and flags, as the screen reads them when it opens.
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_GetAssessmentType(AssessmentTypeID INT)
BEGIN
  SELECT t.AssessmentTypeName FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_GetShowAction(AssessmentTypeID INT)
BEGIN
  SELECT t.ShowAction FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
-- clsDataLookup.GetAssessmentTypeStartAction: 0 show the header, 1 open the header search.
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_StartAction(AssessmentTypeID INT)
BEGIN
  SELECT t.StartActionID FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
-- clsResponse.GetResponseHeaderCopyAllowed: the user's latest check of the type whose header may be copied (none: no row).
CREATE OR REPLACE PROCEDURE QRY_AssessmentHeader_CopyAllowed(AssessmentTypeID INT)
BEGIN
  SELECT r.ResponseID FROM tblResponse r
   WHERE r.AssessmentTypeID = AssessmentTypeID AND r.Deleted = 0
     AND EXISTS (SELECT 1 FROM tblAssessmentHeader h WHERE h.AssessmentTypeID = r.AssessmentTypeID AND h.AllowCopy = 1)
   ORDER BY r.StartDate DESC LIMIT 1;
END//
-- clsResponse.GetAssessmentHeader: the header rows of a check type, in order.
CREATE OR REPLACE PROCEDURE QRY_AssessmentHeader_List(AssessmentTypeID INT, AssessmentID INT)
BEGIN
  SELECT h.AssessmentHeaderID, h.HeaderText, h.DataTypeID, h.DataLookupID, h.CustomLookupID, h.Lookup_DataTypeID,
         CASE WHEN h.DataTypeID IN (9, 10) THEN 1 ELSE 0 END AS IsCombo, h.ResponseRequired, h.ClearForNewCheck,
         h.AllowEdit, h.AllowCopy, h.AllowMultiSelect, h.VariableItem, h.IsMultiCheckUnique, h.SourceObjectColumn
    FROM tblAssessmentHeader h
   WHERE h.AssessmentTypeID = AssessmentTypeID
   ORDER BY h.HeaderOrder, h.AssessmentHeaderID;
END//
-- clsResponseHeaderMulti: the extra header rows of a saved multi-item check (none kept for a standard check).
CREATE OR REPLACE PROCEDURE QRY_ResponseHeaderMulti_ResponseList(ResponseID INT)
BEGIN
  SELECT h.ResponseHeaderID, h.ResponseID, h.AssessmentHeaderID, h.Response, h.SourceID
    FROM tblResponseHeader h WHERE h.ResponseID = ResponseID AND 1 = 0;
END//
-- 011 SystemGlobals.QAFlagText / QAFlagColour: a QA flag's name and colours (an empty colour takes the default).
CREATE OR REPLACE PROCEDURE QRY_QAFlag_GetQAFlag(QAFlagID INT)
BEGIN
  SELECT f.QAFlag FROM tblQAFlag f WHERE f.QAFlagID = QAFlagID;
END//
CREATE OR REPLACE PROCEDURE QRY_DataLookup_SourceCommand(DataLookupID INT)
BEGIN
  SELECT l.SourceCommand FROM tblDataLookup l WHERE l.DataLookupID = DataLookupID;
END//
-- The items of the supplier, stock code and country of origin lookups.
CREATE OR REPLACE PROCEDURE QRY_DataLookup_Supplier()
BEGIN
  SELECT s.SupplierID, s.SupplierName FROM tblSupplier s ORDER BY s.SupplierName;
END//
CREATE OR REPLACE PROCEDURE QRY_DataLookup_StockCode()
BEGIN
  SELECT c.StockCodeID, CONCAT(c.StockCode, ' ', c.StockCodeDescription) FROM tblStockCode c WHERE c.Deleted = 0 ORDER BY c.StockCode;
END//
CREATE OR REPLACE PROCEDURE QRY_DataLookup_Country()
BEGIN
  SELECT c.CountryOfOriginID, c.CountryName FROM tblCountryOfOrigin c ORDER BY c.CountryName;
END//
-- 011 clsDataLookup.GetLookupCommand: a custom lookup's items (value, text).
CREATE OR REPLACE PROCEDURE QRY_CustomLookupItem_Combo(CustomLookupID INT)
BEGIN
  SELECT i.CustomLookupItemID, i.LookupText FROM tblCustomLookupItem i WHERE i.CustomLookupID = CustomLookupID ORDER BY i.ItemOrder;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentHeader_GetLookupTargetType(AssessmentHeaderID INT)
BEGIN
  SELECT t.AssessmentTargetTypeID, t.LookupSP, t.SourceObjectColumn FROM tblAssessmentHeaderTarget t
   WHERE t.AssessmentHeaderID = AssessmentHeaderID;
END//
-- The checks of the type that can be carried out for the header entered (TEMP_ResponseHeader): a check for a stock code
-- only when that stock code was chosen (header lookup 2), a check for no stock code always.
CREATE OR REPLACE PROCEDURE QRY_Assessment_ActiveComboUser(UserID INT, AssessmentTypeID INT)
BEGIN
  SELECT a.AssessmentID, a.AssessmentName FROM tblAssessment a
   WHERE a.AssessmentTypeID = AssessmentTypeID AND a.Active = 1
     AND (a.StockCodeID IS NULL OR EXISTS (SELECT 1 FROM TEMP_ResponseHeader t JOIN tblAssessmentHeader h ON h.AssessmentHeaderID = t.AssessmentHeaderID
                                            WHERE t.UserID = UserID AND h.DataLookupID = 2 AND t.Header_SourceID = a.StockCodeID))
   ORDER BY a.AssessmentName;
END//
-- clsAssessmentType (its settings row, one column per setting).
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_GetDetail(UserID INT, AssessmentTypeID INT)
BEGIN
  SELECT t.AssessmentTypeID, t.AssessmentTypeName, t.AssessmentFormatID AS AssessmentFormat, CAST(t.CanLinkAQC AS INT) AS CanLinkAQC
    FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
-- The completed AQC checks (type 16) of the supplier and stock code in the user's header (TEMP_ResponseHeader, header
-- lookups 1 and 2), newest first, offered when a check of a type that links to them starts (frmPreviousChecks: the
-- first row's GUID and flag are taken; Lookup_ columns are hidden).
CREATE OR REPLACE PROCEDURE QRY_TEMP_ResponseHeader_PreviousAQCResponse(UserID INT, AssessmentID INT)
BEGIN
  SELECT r.EndDate AS CheckDate, a.AssessmentName AS `Check`, sup.Response AS Supplier, stk.Response AS StockCode,
         u.FullName AS CheckedBy, f.QAFlag AS Result, r.ResponseGUID AS GUID, r.Actual_QAFlagID AS Lookup_QAFlagID
    FROM tblResponse r JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID
    JOIN (SELECT h.ResponseID, h.SourceID, h.Response FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
           WHERE ah.DataLookupID = 1) sup ON sup.ResponseID = r.ResponseID
    JOIN (SELECT h.ResponseID, h.SourceID, h.Response FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
           WHERE ah.DataLookupID = 2) stk ON stk.ResponseID = r.ResponseID
    LEFT JOIN tblUser u ON u.UserID = r.UserID LEFT JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID
   WHERE r.AssessmentTypeID = 16 AND r.ResponseStatus = 1 AND r.Deleted = 0
     AND sup.SourceID = (SELECT t.Header_SourceID FROM TEMP_ResponseHeader t JOIN tblAssessmentHeader h ON h.AssessmentHeaderID = t.AssessmentHeaderID
                          WHERE t.UserID = UserID AND h.DataLookupID = 1 LIMIT 1)
     AND stk.SourceID = (SELECT t.Header_SourceID FROM TEMP_ResponseHeader t JOIN tblAssessmentHeader h ON h.AssessmentHeaderID = t.AssessmentHeaderID
                          WHERE t.UserID = UserID AND h.DataLookupID = 2 LIMIT 1)
   ORDER BY r.EndDate DESC;
END//
-- The checks of the type carried out between the dates (previous checks tab), newest first; with ShowOutstanding only
-- those not completed, with AssessmentID only that check.
CREATE OR REPLACE PROCEDURE QRY_Response_PreviousList(AssessmentTypeID INT, DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT,
    AssessmentID INT, ShowOutstanding BOOLEAN, DisplayMode INT)
BEGIN
  SELECT r.ResponseID, a.AssessmentName, sup.Response AS Supplier, r.StartDate, r.EndDate, u.FullName AS CheckedBy,
         r.Actual_Score, r.Actual_QAFlagID, CAST(NULL AS INT) AS Override_QAFlagID, 0 AS NumAttachments,
         r.ResponseStatus AS IsApproved, 0 AS MultiCheckLevel, 0 AS IsWebCheck
    FROM tblResponse r
    JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID
    LEFT JOIN tblUser u ON u.UserID = r.UserID
    LEFT JOIN (SELECT h.ResponseID, h.Response FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
                WHERE ah.DataLookupID = 1) sup ON sup.ResponseID = r.ResponseID
   WHERE r.AssessmentTypeID = AssessmentTypeID AND r.Deleted = 0 AND r.StartDate BETWEEN DateFrom AND DateTo
     AND (AssessmentID IS NULL OR r.AssessmentID = AssessmentID)
     AND (COALESCE(ShowOutstanding, 0) = 0 OR r.ResponseStatus = 0)
   ORDER BY r.StartDate DESC;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_Combo(UserID INT)
BEGIN
  SELECT t.AssessmentTypeID, t.AssessmentTypeName AS AssessmentType FROM tblAssessmentType t WHERE t.Deleted = 0 ORDER BY t.AssessmentTypeName;
END//
-- Starting a check: the user's checks of the same check, not completed, whose header answers are those entered
-- (TEMP_ResponseHeader), newest first; the screen offers to carry on with the first.
CREATE OR REPLACE PROCEDURE QRY_TEMP_ResponseHeader_PreviousReponse(UserID INT, AssessmentID INT)
BEGIN
  SELECT r.ResponseID, r.StartDate FROM tblResponse r
   WHERE r.AssessmentID = AssessmentID AND r.UserID = UserID AND r.ResponseStatus = 0 AND r.Deleted = 0
     AND NOT EXISTS (SELECT 1 FROM TEMP_ResponseHeader t
                      WHERE t.UserID = UserID
                        AND NOT EXISTS (SELECT 1 FROM tblResponseHeader h WHERE h.ResponseID = r.ResponseID AND h.AssessmentHeaderID = t.AssessmentHeaderID
                                           AND (h.SourceID = t.Header_SourceID OR h.Response = t.Header_Text)))
   ORDER BY r.StartDate DESC;
END//
-- Completed checks of the same check on the same header within the repeat period (none kept: repeat checks are off).
CREATE OR REPLACE PROCEDURE QRY_TEMP_ResponseHeader_RepeatCheckReponse(UserID INT, AssessmentID INT)
BEGIN
  SELECT r.ResponseID, r.StartDate FROM tblResponse r WHERE r.AssessmentID = AssessmentID AND 1 = 0;
END//
-- The answer limits of a question (clsResponse.NumericWithinMinMax, asked as a typed number leaves its cell).
CREATE OR REPLACE PROCEDURE QRY_AssessmentQuestion_MinMax(AssessmentQuestionID INT)
BEGIN
  SELECT q.Acceptable_Numeric_Min, q.Acceptable_Numeric_Max FROM tblAssessmentQuestion q WHERE q.AssessmentQuestionID = AssessmentQuestionID;
END//
CREATE OR REPLACE PROCEDURE QRY_Assessment_GetAssessmentDisplay(AssessmentID INT)
BEGIN
  SELECT a.DisplayMode FROM tblAssessment a WHERE a.AssessmentID = AssessmentID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentQuestionConstraint_List(AssessmentID INT)
BEGIN
  SELECT c.*, q.AssessmentID, f.QAFlag FROM tblAssessmentQuestionConstraint c JOIN tblAssessmentQuestion q ON q.AssessmentQuestionID = c.AssessmentQuestionID
    LEFT JOIN tblQAFlag f ON f.QAFlagID = c.QAFlagID
   WHERE q.AssessmentID = AssessmentID ORDER BY c.AssessmentQuestionID, c.ConstraintOrder, c.AssessmentQuestionConstraintID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentConstraint_List(AssessmentID INT)
BEGIN
  SELECT c.* FROM tblAssessmentConstraint c WHERE c.AssessmentID = AssessmentID
   ORDER BY c.AssessmentConstraintTypeID, c.Constraint_Score_Min DESC;
END//
CREATE OR REPLACE PROCEDURE QRY_ResponseQuestionSample_ResponseList(ResponseID INT)
BEGIN
  SELECT s.ResponseSampleID, s.ResponseQuestionID, s.AssessmentQuestionID, s.SampleNo, s.Sample_Numeric, s.Sample_Boolean,
         s.Recommended_QAFlagID
    FROM tblResponseQuestionSample s WHERE s.ResponseID = ResponseID ORDER BY s.AssessmentQuestionID, s.SampleNo, s.ResponseSampleID;
END//
CREATE OR REPLACE PROCEDURE QRY_AllowCompletionWithNoAssessment(AssessmentTypeID INT)
BEGIN
  SELECT 0 FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
-- The procedure that validates a check type's header (its name; NULL: none).
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_GetValidateHeaderSP(AssessmentTypeID INT)
BEGIN
  SELECT t.ValidateHeaderSP FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_GetValidateAttachment(AssessmentTypeID INT)
BEGIN
  SELECT 0 FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
CREATE OR REPLACE PROCEDURE SAVE_ResponseHeader(ResponseHeaderID INT, ResponseID INT, UserID INT, AssessmentHeaderID INT,
    Header_Boolean BOOLEAN, Header_Date DATETIME(3), Header_Numeric DECIMAL(18,4), Header_SourceID INT, Header_Text VARCHAR(500))
BEGIN
  DECLARE vID INT DEFAULT COALESCE(ResponseHeaderID, 0);
  IF vID = 0 THEN
    SELECT h.ResponseHeaderID INTO vID FROM tblResponseHeader h WHERE h.ResponseID = ResponseID AND h.AssessmentHeaderID = AssessmentHeaderID LIMIT 1;
  END IF;
  IF COALESCE(vID, 0) > 0 THEN
    UPDATE tblResponseHeader h SET h.Response = Header_Text, h.SourceID = Header_SourceID, h.Header_Boolean = Header_Boolean,
           h.Header_Date = Header_Date, h.Header_Numeric = Header_Numeric WHERE h.ResponseHeaderID = vID;
  ELSE
    INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID, Header_Boolean, Header_Date, Header_Numeric)
    VALUES (ResponseID, AssessmentHeaderID, Header_Text, Header_SourceID, Header_Boolean, Header_Date, Header_Numeric);
    SET vID = LAST_INSERT_ID();
  END IF;
  SELECT vID;
END//
CREATE OR REPLACE PROCEDURE SAVE_ResponseQuestion(ResponseQuestionID INT, ResponseID INT, UserID INT, AssessmentQuestionID INT,
    Response_Boolean BOOLEAN, Response_Date DATETIME(3), Response_Numeric DECIMAL(18,4), Response_SourceID INT, Response_Text VARCHAR(500),
    QuestionComment LONGTEXT, Score DECIMAL(18,4), Recommended_QAFlagID INT)
BEGIN
  DECLARE vID INT DEFAULT COALESCE(ResponseQuestionID, 0);
  IF vID = 0 THEN
    SELECT q.ResponseQuestionID INTO vID FROM tblResponseQuestion q WHERE q.ResponseID = ResponseID AND q.AssessmentQuestionID = AssessmentQuestionID LIMIT 1;
  END IF;
  IF COALESCE(vID, 0) > 0 THEN
    UPDATE tblResponseQuestion q SET q.Response = COALESCE(Response_Text, CAST(Response_Numeric AS CHAR), CAST(Response_Boolean AS CHAR)),
           q.SourceID = Response_SourceID, q.Response_Boolean = Response_Boolean, q.Response_Date = Response_Date,
           q.Response_Numeric = Response_Numeric, q.QuestionComment = QuestionComment, q.Score = Score, q.QAFlagID = Recommended_QAFlagID
     WHERE q.ResponseQuestionID = vID;
  ELSE
    INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response, SourceID, Response_Boolean, Response_Date, Response_Numeric,
        QuestionComment, Score, QAFlagID)
    VALUES (ResponseID, AssessmentQuestionID, COALESCE(Response_Text, CAST(Response_Numeric AS CHAR), CAST(Response_Boolean AS CHAR)),
        Response_SourceID, Response_Boolean, Response_Date, Response_Numeric, QuestionComment, Score, Recommended_QAFlagID);
    SET vID = LAST_INSERT_ID();
  END IF;
  SELECT vID;
END//
-- A sample of a saved answer (clsResponse.SaveResponseSamples, after its question is saved): the answer gives the
-- check and the question; returns the sample's ID.
CREATE OR REPLACE PROCEDURE SAVE_ResponseQuestionSample(UserID INT, ResponseSampleID INT, ResponseQuestionID INT, SampleNo INT,
    Sample_Numeric DOUBLE, Sample_Boolean BOOLEAN, Recommended_QAFlagID INT)
BEGIN
  DECLARE vID INT DEFAULT COALESCE(ResponseSampleID, 0);
  IF vID > 0 THEN
    UPDATE tblResponseQuestionSample s SET s.SampleNo = SampleNo, s.Sample_Numeric = Sample_Numeric, s.Sample_Boolean = Sample_Boolean,
           s.Recommended_QAFlagID = Recommended_QAFlagID WHERE s.ResponseSampleID = vID;
  ELSE
    INSERT INTO tblResponseQuestionSample (ResponseQuestionID, ResponseID, AssessmentQuestionID, SampleNo, Sample_Numeric, Sample_Boolean,
        Recommended_QAFlagID)
    SELECT q.ResponseQuestionID, q.ResponseID, q.AssessmentQuestionID, SampleNo, Sample_Numeric, Sample_Boolean, Recommended_QAFlagID
      FROM tblResponseQuestion q WHERE q.ResponseQuestionID = ResponseQuestionID;
    IF ROW_COUNT() > 0 THEN SET vID = LAST_INSERT_ID(); END IF;
  END IF;
  SELECT vID;
END//
CREATE OR REPLACE PROCEDURE SAVE_ResponseFooter(ResponseFooterID INT, ResponseID INT, UserID INT, AssessmentFooterID INT,
    Footer_Boolean BOOLEAN, Footer_Date DATETIME(3), Footer_Numeric DECIMAL(18,4), Footer_SourceID INT, Footer_Text VARCHAR(500))
BEGIN
  DELETE FROM tblResponseFooter WHERE tblResponseFooter.ResponseID = ResponseID AND tblResponseFooter.AssessmentFooterID = AssessmentFooterID;
  INSERT INTO tblResponseFooter (ResponseID, AssessmentFooterID, Response, SourceID, Footer_Boolean, Footer_Date, Footer_Numeric)
  VALUES (ResponseID, AssessmentFooterID, Footer_Text, Footer_SourceID, Footer_Boolean, Footer_Date, Footer_Numeric);
  SELECT LAST_INSERT_ID();
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_SaveAction(AssessmentTypeID INT)
BEGIN
  SELECT t.SaveActionType, t.SaveAction FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_CompleteAction(AssessmentTypeID INT)
BEGIN
  SELECT t.CompleteActionType, t.CompleteAction FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_QCActionAction(AssessmentTypeID INT)
BEGIN
  SELECT t.QCActionActionType, t.QCActionAction FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
DELIMITER ;
