-- The summary and scorecard reports the alert engine mails (011 clsActiveAlert.CreatePeriodAlerts): the QC summary
-- report (clsResponseSummaryReport: the checks RPT_ResponseSummary_FillSelected put in TEMP_Selected, one line each,
-- with their pictures), the user scorecard (clsUserScorecardReport: the checks of the user's report filter counted by
-- user/location/region/site, date and supplier or stock code level), the lookups a scorecard can be reported by, and
-- the look-ups of a cached spec report (clsQASSpecReport).
DELIMITER //
-- One line per selected check, oldest first: when, what, who, supplier, product, flag, score and comments.
CREATE OR REPLACE PROCEDURE RPT_ResponseSummary(DateFrom DATETIME(3), DateTo DATETIME(3), UserID INT, ShowAttachments BOOLEAN)
BEGIN
  SELECT r.ResponseID, r.EndDate, t.AssessmentTypeName AS AssessmentType, a.AssessmentName, u.FullName AS UserName,
         s.SupplierName AS Supplier, sc.StockCode, sc.StockCodeDescription, f.QAFlag, r.Actual_Score AS Score,
         r.QuantityReceived, r.QuantityRejected, r.Comments, DateFrom AS DateFrom, DateTo AS DateTo
    FROM TEMP_Selected ts JOIN vwResponseSupplierProduct r ON r.ResponseID = ts.SelectedID
    JOIN tblAssessmentType t ON t.AssessmentTypeID = r.AssessmentTypeID
    LEFT JOIN tblAssessment a ON a.AssessmentID = r.AssessmentID LEFT JOIN tblUser u ON u.UserID = r.UserID
    LEFT JOIN tblSupplier s ON s.SupplierID = r.SupplierID LEFT JOIN tblStockCode sc ON sc.StockCodeID = r.StockCodeID
    LEFT JOIN tblQAFlag f ON f.QAFlagID = r.Actual_QAFlagID
   WHERE ts.UserID = UserID AND ts.TransactionID IS NULL
   ORDER BY r.EndDate, r.ResponseID;
END//
-- The pictures attached to the selected checks (attachment source 1, a check).
CREATE OR REPLACE PROCEDURE RPT_ResponseSummary_Attachments(UserId INT)
BEGIN
  SELECT t.SourceObjectID AS ResponseID, t.AttachmentID, t.AttachmentTitle, t.AttachmentFileName, t.Attachment, t.LanvalorStorageId
    FROM TEMP_Selected ts JOIN tblAttachment t ON t.AttachmentSourceID = 1 AND t.SourceObjectID = ts.SelectedID AND t.Deleted = 0
   WHERE ts.UserID = UserId AND ts.TransactionID IS NULL
   ORDER BY t.SourceObjectID, t.AttachmentID;
END//
-- The system lookups (id and name) a scorecard can also be reported by.
CREATE OR REPLACE PROCEDURE QRY_DataLookup_Combo(UserID INT)
BEGIN
  SELECT l.DataLookupID, l.DataLookupName AS DataLookup FROM tblDataLookup l ORDER BY l.DataLookupName;
END//
-- The completed checks of the user's report filter (its dates, check types and tiers) the scorecard counts.
CREATE OR REPLACE PROCEDURE RPT_Scorecard_FillSelected(UserID INT)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID)
  SELECT UserID, r.ResponseID FROM tblResponse r LEFT JOIN TEMP_ReportFilter f ON f.UserID = UserID
   WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1
     AND r.EndDate BETWEEN COALESCE(f.DateFrom, '1900-01-01') AND COALESCE(f.DateTo, '2100-01-01')
     AND (COALESCE(f.AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(r.AssessmentTypeID, REPLACE(f.AssessmentTypeID_LIST, ' ', '')) > 0)
     AND fnCheckPassesReportFilter(UserID, r.ResponseID);
END//
-- The selected checks from DateFrom to DateTo counted per subject (ReportBy: 1 the user who did them, 2 the user's
-- location, 3 the region, 53/54 the header answered from that lookup), per day, week (its Monday) or the whole period
-- (GroupDatesBy 1, 2, 3) and per supplier, stock code, area, group or sub-group (GroupDetailBy 1 to 5), with how many
-- were green, amber and red, and their average score.
CREATE OR REPLACE PROCEDURE RPT_Scorecard(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), ReportBy INT, GroupDatesBy INT,
    GroupDetailBy INT)
BEGIN
  SELECT x.ReportByName, x.ReportByName2, x.GroupDate, x.GroupDetail, COUNT(*) AS NumChecks,
         SUM(x.Actual_QAFlagID = 1) AS NumGreen, SUM(x.Actual_QAFlagID = 2) AS NumAmber, SUM(x.Actual_QAFlagID = 3) AS NumRed,
         ROUND(AVG(x.Actual_Score), 2) AS AvgScore
    FROM (SELECT r.Actual_QAFlagID, r.Actual_Score,
                 CASE ReportBy WHEN 1 THEN u.FullName WHEN 2 THEN l.LocationName WHEN 3 THEN 'None'
                      ELSE (SELECT MIN(h.Response) FROM tblResponseHeader h JOIN tblAssessmentHeader ah ON ah.AssessmentHeaderID = h.AssessmentHeaderID
                             WHERE h.ResponseID = r.ResponseID AND ah.DataLookupID = ReportBy) END AS ReportByName,
                 CASE ReportBy WHEN 1 THEN l.LocationName ELSE 'None' END AS ReportByName2,
                 CASE GroupDatesBy WHEN 1 THEN DATE(r.EndDate) WHEN 2 THEN DATE_SUB(DATE(r.EndDate), INTERVAL WEEKDAY(r.EndDate) DAY)
                      ELSE DATE(DateFrom) END AS GroupDate,
                 CASE GroupDetailBy WHEN 1 THEN s.SupplierName WHEN 2 THEN sc.StockCode WHEN 3 THEN sc.StockCodeArea
                      WHEN 4 THEN sc.StockCodeGroup WHEN 5 THEN sc.StockCodeSubGroup END AS GroupDetail
            FROM TEMP_Selected ts JOIN vwResponseSupplierProduct r ON r.ResponseID = ts.SelectedID
            LEFT JOIN tblUser u ON u.UserID = r.UserID LEFT JOIN tblLocation l ON l.LocationID = u.LocationID
            LEFT JOIN tblSupplier s ON s.SupplierID = r.SupplierID LEFT JOIN tblStockCode sc ON sc.StockCodeID = r.StockCodeID
           WHERE ts.UserID = UserID AND ts.TransactionID IS NULL AND r.EndDate BETWEEN DateFrom AND DateTo) x
   GROUP BY x.ReportByName, x.ReportByName2, x.GroupDate, x.GroupDetail
   ORDER BY x.ReportByName, x.GroupDate, x.GroupDetail;
END//
DELIMITER ;
