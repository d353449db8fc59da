-- The corrective action performance report (011 clsCorrectiveActionPerformanceReport, layout
-- CorrectiveActionPerformanceReport in CommonReports.xml): the corrective actions logged between the dates that pass
-- the report's two list filters (CAFilterTypeID 1 supplier, 6 location, 11 user: fnCAInFilterList), summed up per
-- assignee (user, group or supplier), and for the chart how many were completed on time, completed late or are not
-- completed (the chart's Green, Orange, Red in that order). Deleted and cancelled actions are left out.
DELIMITER //
CREATE OR REPLACE PROCEDURE RPT_CorrectiveActionPerformance(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3),
    CAFilterTypeID1 INT, CAFilterID1_LIST LONGTEXT, CAFilterText1_LIST LONGTEXT,
    CAFilterTypeID2 INT, CAFilterID2_LIST LONGTEXT, CAFilterText2_LIST LONGTEXT)
BEGIN
  SELECT COALESCE(au.FullName, g.NotificationGroupName, sp.SupplierName, 'Unassigned') AS AssignedTo,
         COUNT(*) AS NumberOfCAs,
         SUM(c.DateCompleted IS NOT NULL) AS Completed,
         SUM(c.DateCompleted IS NOT NULL AND (c.DateDeadline IS NULL OR c.DateCompleted <= c.DateDeadline)) AS CompletedOnTime,
         SUM(c.DateCompleted IS NOT NULL AND c.DateCompleted > c.DateDeadline) AS CompletedLate,
         SUM(c.DateCompleted IS NULL) AS Outstanding,
         SUM(c.DateCompleted IS NULL AND c.DateDeadline < NOW(3)) AS Overdue,
         ROUND(100 * SUM(c.DateCompleted IS NOT NULL AND (c.DateDeadline IS NULL OR c.DateCompleted <= c.DateDeadline)) / COUNT(*), 1) AS PercentOnTime,
         DateFrom, DateTo, CONCAT_WS(' / ', NULLIF(CAFilterText1_LIST, ''), NULLIF(CAFilterText2_LIST, '')) AS FilterText
    FROM tblCorrectiveAction c
    LEFT JOIN tblUser au ON au.UserID = c.AssignUserID LEFT JOIN tblNotificationGroup g ON g.NotificationGroupID = c.NotificationGroupID
    LEFT JOIN tblSupplier sp ON sp.SupplierID = c.AssignSupplierID
   WHERE c.Deleted = 0 AND c.CAStatusID <> 8 AND c.DateLogged BETWEEN DateFrom AND DateTo
     AND fnCAInFilterList(CAFilterTypeID1, CAFilterID1_LIST, c.AssignSupplierID, c.LocationID, c.AssignUserID)
     AND fnCAInFilterList(CAFilterTypeID2, CAFilterID2_LIST, c.AssignSupplierID, c.LocationID, c.AssignUserID)
   GROUP BY COALESCE(au.FullName, g.NotificationGroupName, sp.SupplierName, 'Unassigned')
   ORDER BY AssignedTo;
END//
CREATE OR REPLACE PROCEDURE RPT_CorrectiveActionPerformance_SubChart(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3),
    CAFilterTypeID1 INT, CAFilterID1_LIST LONGTEXT, CAFilterTypeID2 INT, CAFilterID2_LIST LONGTEXT)
BEGIN
  SELECT x.Label, x.NumberOfCAs FROM (
    SELECT b.Bucket, b.Label, COUNT(c.CorrectiveActionID) AS NumberOfCAs, SUM(COUNT(c.CorrectiveActionID)) OVER () AS Total
      FROM (SELECT 1 AS Bucket, 'Completed on time' AS Label UNION ALL SELECT 2, 'Completed late' UNION ALL SELECT 3, 'Not completed') b
      LEFT JOIN tblCorrectiveAction c ON c.Deleted = 0 AND c.CAStatusID <> 8 AND c.DateLogged BETWEEN DateFrom AND DateTo
       AND fnCAInFilterList(CAFilterTypeID1, CAFilterID1_LIST, c.AssignSupplierID, c.LocationID, c.AssignUserID)
       AND fnCAInFilterList(CAFilterTypeID2, CAFilterID2_LIST, c.AssignSupplierID, c.LocationID, c.AssignUserID)
       AND b.Bucket = CASE WHEN c.DateCompleted IS NULL THEN 3 WHEN c.DateCompleted > c.DateDeadline THEN 2 ELSE 1 END
     GROUP BY b.Bucket, b.Label) x
   WHERE x.Total > 0                                      -- every slice (so each keeps its colour), none when no action
   ORDER BY x.Bucket;
END//
DELIMITER ;
