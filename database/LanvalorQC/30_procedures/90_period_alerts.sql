-- Scheduled alerts (clsActiveAlert.CreatePeriodAlerts): the active set-ups of a frequency (or one set-up), their
-- recipients, marking each sent; and the checks a detailed alert reports on (clsResponseReport.FillSelected_PeriodAlerts:
-- the QA flags wanted into TEMP_SelectedItem, then the completed checks since the last alert into TEMP_Selected).
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_NotificationSetup_Period(Frequency INT, NotificationSetupID INT)
BEGIN
  SELECT n.NotificationSetupID, n.NotificationName, n.Frequency, n.NotificationTypeID, n.ReportType, n.AutomatedReportID,
         n.AssessmentTypeID, t.AssessmentTypeName AS Lookup_AssessmentTypeID, n.AssessmentID, a.AssessmentName AS Lookup_AssessmentID,
         n.QAFlagID, f.QAFlag AS Lookup_QAFlagID, n.NotificationGroupID, n.DoNotFilter, n.LastSent
    FROM tblNotificationSetup n LEFT JOIN tblAssessmentType t ON t.AssessmentTypeID = n.AssessmentTypeID
    LEFT JOIN tblAssessment a ON a.AssessmentID = n.AssessmentID LEFT JOIN tblQAFlag f ON f.QAFlagID = n.QAFlagID
   WHERE n.Active = 1 AND n.Frequency = Frequency AND (NotificationSetupID IS NULL OR n.NotificationSetupID = NotificationSetupID)
   ORDER BY n.NotificationSetupID;
END//
CREATE OR REPLACE PROCEDURE QRY_NotificationSetup_Users(NotificationSetupID INT)
BEGIN
  SELECT u.UserID, u.FullName, u.Email AS EMail
    FROM tblNotificationSetup n JOIN tblNotificationGroupUser g ON g.NotificationGroupID = n.NotificationGroupID
    JOIN tblUser u ON u.UserID = g.UserID
   WHERE n.NotificationSetupID = NotificationSetupID AND u.Email IS NOT NULL AND u.LeftCompany = 0 AND u.Deleted = 0
   ORDER BY u.UserID;
END//
CREATE OR REPLACE PROCEDURE UP_NotificationSetup_NotificationSent(NotificationSetupID INT)
BEGIN
  UPDATE tblNotificationSetup n SET n.LastSent = NOW(3) WHERE n.NotificationSetupID = NotificationSetupID;
END//
-- The QA flags an alert reports (one, or every flag with none given).
CREATE OR REPLACE PROCEDURE APP_TEMP_SelectedItem_QAFlag(UserID INT, QAFlagID INT)
BEGIN
  DELETE FROM TEMP_SelectedItem WHERE TEMP_SelectedItem.UserID = UserID AND TEMP_SelectedItem.TransactionID IS NULL;
  INSERT INTO TEMP_SelectedItem (UserID, SelectedID, SelectedText)
  SELECT UserID, f.QAFlagID, f.QAFlag FROM tblQAFlag f WHERE COALESCE(QAFlagID, 0) = 0 OR f.QAFlagID = QAFlagID;
END//
CREATE OR REPLACE PROCEDURE RPT_ResponseSummary_FillSelected(AssessmentTypeID_LIST LONGTEXT, AssessmentID INT, DateFrom DATETIME(3),
    DateTo DATETIME(3), AlertPeriod INT, UserID INT, FilterApplied BOOLEAN, HideEmptyChecks BOOLEAN)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText)
  SELECT UserID, r.ResponseID, NULL FROM tblResponse r
   WHERE r.Deleted = 0 AND r.Hidden = 0 AND r.ResponseStatus = 1 AND r.EndDate > DateFrom AND r.EndDate <= DateTo
     AND (COALESCE(AssessmentTypeID_LIST, '') IN ('', '0') OR FIND_IN_SET(r.AssessmentTypeID, AssessmentTypeID_LIST) > 0)
     AND (COALESCE(AssessmentID, 0) = 0 OR r.AssessmentID = AssessmentID)
     AND r.Actual_QAFlagID IN (SELECT i.SelectedID FROM TEMP_SelectedItem i WHERE i.UserID = UserID AND i.TransactionID IS NULL)
     AND (COALESCE(FilterApplied, 0) = 0 OR fnCheckPassesReportFilter(UserID, r.ResponseID))
     AND (COALESCE(HideEmptyChecks, 0) = 0 OR EXISTS (SELECT 1 FROM tblResponseQuestion q WHERE q.ResponseID = r.ResponseID))
   ORDER BY r.EndDate;
END//
-- The subject and message a detailed alert takes from its checks (none configured: the report's own).
CREATE OR REPLACE PROCEDURE QRY_Response_SummaryAlert(UserID INT)
BEGIN
  SELECT r.ResponseID, CAST(NULL AS CHAR(200)) AS Subject, CAST(NULL AS CHAR(200)) AS MessageBody,
         NULL AS AssessmentHeaderID, NULL AS HeaderText, NULL AS ResponseText
    FROM TEMP_Selected ts JOIN tblResponse r ON r.ResponseID = ts.SelectedID WHERE ts.UserID = UserID AND 1 = 0;
END//
DELIMITER ;
-- Set-ups sent at a time of day whose time has come today and that have not gone since (CreateAlertsByTime).
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_NotificationSetup_TimePending()
BEGIN
  SELECT n.NotificationSetupID, n.Frequency FROM tblNotificationSetup n
   WHERE n.Active = 1 AND n.SendTime IS NOT NULL AND TIMESTAMP(CURDATE(), n.SendTime) <= NOW(3)
     AND (n.LastSent IS NULL OR n.LastSent < TIMESTAMP(CURDATE(), n.SendTime))
   ORDER BY n.SendTime, n.NotificationSetupID;
END//

-- The quarterly user metric report to the account manager (CreateUserMetricReport): users and checks this quarter,
-- the office users, checks by device (office or a registered mobile) with the count of active mobiles, by check type,
-- and the intake checks' flags by week.
CREATE OR REPLACE PROCEDURE RPT_UserMetric(DateTo DATETIME(3))
BEGIN
  SELECT DATE_SUB(DATE_ADD(DATE(DateTo), INTERVAL 1 DAY), INTERVAL 3 MONTH) AS DateFrom, DateTo,
         (SELECT COUNT(*) FROM tblUser u WHERE u.Deleted = 0 AND u.LeftCompany = 0 AND u.IsUserGroup = 0) AS NumUsers,
         (SELECT COUNT(DISTINCT l.UserID) FROM tblUserLog l WHERE l.LoggedIn > DATE_SUB(DateTo, INTERVAL 3 MONTH) AND l.LoggedIn <= DateTo) AS NumActiveUsers,
         (SELECT COUNT(*) FROM tblResponse r WHERE r.Deleted = 0 AND r.EndDate > DATE_SUB(DateTo, INTERVAL 3 MONTH) AND r.EndDate <= DateTo) AS NumChecks;
END//
CREATE OR REPLACE PROCEDURE RPT_UserMetric_OfficeUsers(DateTo DATETIME(3))
BEGIN
  SELECT u.UserName, u.FullName, MAX(l.LoggedIn) AS LastLogIn,
         (SELECT COUNT(*) FROM tblResponse r WHERE r.UserID = u.UserID AND r.Deleted = 0 AND r.EndDate > DATE_SUB(DateTo, INTERVAL 3 MONTH) AND r.EndDate <= DateTo) AS NumChecks
    FROM tblUser u LEFT JOIN tblUserLog l ON l.UserID = u.UserID AND l.LoggedIn <= DateTo
   WHERE u.Deleted = 0 AND u.LeftCompany = 0 AND u.IsUserGroup = 0
   GROUP BY u.UserID, u.UserName, u.FullName ORDER BY u.FullName;
END//
CREATE OR REPLACE PROCEDURE RPT_UserMetric_ByDevice(DateTo DATETIME(3))
BEGIN
  SELECT IF(EXISTS (SELECT 1 FROM SYNC_Client c WHERE c.UserID = r.UserID AND c.Enabled = 1), 'Mobile', 'Office') AS Device, COUNT(*) AS NumChecks
    FROM tblResponse r WHERE r.Deleted = 0 AND r.EndDate > DATE_SUB(DateTo, INTERVAL 3 MONTH) AND r.EndDate <= DateTo
   GROUP BY 1 ORDER BY 1;
  SELECT COUNT(*) AS NumberOfMobiles FROM SYNC_Client c WHERE c.Enabled = 1 AND c.LastSync > DATE_SUB(DateTo, INTERVAL 3 MONTH);
END//
CREATE OR REPLACE PROCEDURE RPT_UserMetric_ByAssessmentType(DateTo DATETIME(3))
BEGIN
  SELECT t.AssessmentTypeName AS AssessmentType, COUNT(r.ResponseID) AS NumChecks
    FROM tblAssessmentType t JOIN tblResponse r ON r.AssessmentTypeID = t.AssessmentTypeID AND r.Deleted = 0
     AND r.EndDate > DATE_SUB(DateTo, INTERVAL 3 MONTH) AND r.EndDate <= DateTo
   GROUP BY t.AssessmentTypeID, t.AssessmentTypeName ORDER BY t.AssessmentTypeName;
END//
CREATE OR REPLACE PROCEDURE RPT_UserMetric_RAGArrivalChecks()
BEGIN
  SELECT DATE_FORMAT(r.EndDate, '%x-%v') AS CheckWeek, SUM(r.Actual_QAFlagID = 1) AS NumGreen, SUM(r.Actual_QAFlagID = 2) AS NumAmber,
         SUM(r.Actual_QAFlagID = 3) AS NumRed
    FROM tblResponse r WHERE r.Deleted = 0 AND r.AssessmentTypeID = 1 AND r.EndDate > DATE_SUB(NOW(3), INTERVAL 13 WEEK)
   GROUP BY 1 ORDER BY 1;
END//
DELIMITER ;
