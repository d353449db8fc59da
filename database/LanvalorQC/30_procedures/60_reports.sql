-- QC central: report plumbing (011 clsReportFilter, QCReport, clsReport) and the report procedures of the hotsheet
-- and corrective action detail reports.
DELIMITER //
-- The criteria of the user's current report filter (clsReportFilter.ApplyFilter), read by the RPT_ procedures.
CREATE OR REPLACE PROCEDURE APP_Temp_ReportFilter(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentTypeID_LIST LONGTEXT,
  ReportFilterID1 INT, FilterID_LIST1 LONGTEXT, FilterText_LIST1 LONGTEXT, ReportFilterID2 INT, FilterID_LIST2 LONGTEXT,
  FilterText_LIST2 LONGTEXT, Offline BOOLEAN, SearchLocalChecksIfOffline BOOLEAN, TransactionID CHAR(36))
BEGIN
  DELETE FROM TEMP_ReportFilter WHERE TEMP_ReportFilter.UserID = UserID;
  INSERT INTO TEMP_ReportFilter (UserID, DateFrom, DateTo, AssessmentTypeID_LIST, ReportFilterID1, FilterID_LIST1, FilterText_LIST1,
                                 ReportFilterID2, FilterID_LIST2, FilterText_LIST2, TransactionID)
  VALUES (UserID, DateFrom, DateTo, AssessmentTypeID_LIST, ReportFilterID1, NULLIF(FilterID_LIST1, '0'), FilterText_LIST1,
          ReportFilterID2, NULLIF(FilterID_LIST2, '0'), FilterText_LIST2, TransactionID);
END//
CREATE OR REPLACE PROCEDURE APP_Temp_ReportFilter_StockCode(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentTypeID_LIST LONGTEXT,
  ReportFilterID1 INT, FilterID_LIST1 LONGTEXT, FilterText_LIST1 LONGTEXT, ReportFilterID2 INT, FilterID_LIST2 LONGTEXT,
  FilterText_LIST2 LONGTEXT, Offline BOOLEAN, SearchLocalChecksIfOffline BOOLEAN, TransactionID CHAR(36))
BEGIN
  CALL APP_Temp_ReportFilter(UserID, DateFrom, DateTo, AssessmentTypeID_LIST, ReportFilterID1, FilterID_LIST1, FilterText_LIST1,
                             ReportFilterID2, FilterID_LIST2, FilterText_LIST2, Offline, SearchLocalChecksIfOffline, TransactionID);
END//
CREATE OR REPLACE PROCEDURE APP_Temp_ReportFilter_CorrectiveAction(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), AssessmentTypeID_LIST LONGTEXT,
  ReportFilterID1 INT, FilterID_LIST1 LONGTEXT, FilterText_LIST1 LONGTEXT, ReportFilterID2 INT, FilterID_LIST2 LONGTEXT,
  FilterText_LIST2 LONGTEXT, Offline BOOLEAN, SearchLocalChecksIfOffline BOOLEAN, TransactionID CHAR(36))
BEGIN
  CALL APP_Temp_ReportFilter(UserID, DateFrom, DateTo, AssessmentTypeID_LIST, ReportFilterID1, FilterID_LIST1, FilterText_LIST1,
                             ReportFilterID2, FilterID_LIST2, FilterText_LIST2, Offline, SearchLocalChecksIfOffline, TransactionID);
END//
-- Whether a row passes the user's report filter on one kind of value (eReportFilterID) with the given id.
CREATE OR REPLACE FUNCTION fnReportFilterPasses(pUserID INT, pReportFilterID INT, pID INT) RETURNS BOOLEAN READS SQL DATA
BEGIN
  RETURN NOT EXISTS (SELECT 1 FROM TEMP_ReportFilter f WHERE f.UserID = pUserID AND f.ReportFilterID1 = pReportFilterID AND f.FilterID_LIST1 IS NOT NULL
                        AND FIND_IN_SET(pID, REPLACE(f.FilterID_LIST1, ' ', '')) = 0)
     AND NOT EXISTS (SELECT 1 FROM TEMP_ReportFilter f WHERE f.UserID = pUserID AND f.ReportFilterID2 = pReportFilterID AND f.FilterID_LIST2 IS NOT NULL
                        AND FIND_IN_SET(pID, REPLACE(f.FilterID_LIST2, ' ', '')) = 0);
END//
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_GetHasID(ReportFilterID INT)
BEGIN
  SELECT f.LookupCommand IS NOT NULL AS HasID FROM tblReportFilter f WHERE f.ReportFilterID = ReportFilterID;
END//
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_StockCodeFilter(UserID INT)
BEGIN
  SELECT f.ReportFilterID, f.ReportFilterName FROM tblReportFilter f WHERE f.ReportFilterID BETWEEN 2 AND 5 ORDER BY f.ReportFilterID;
END//
CREATE OR REPLACE PROCEDURE APP_Temp_ReportGroupBy_Response(UserID INT, GroupBy INT)
BEGIN
  SELECT 1 WHERE 1 = 0;
END//

-- Layouts stored in the database to replace an embedded one (none by default).
CREATE OR REPLACE PROCEDURE QRY_CustomReport_AssemblyList(AssemblyName VARCHAR(200), XMLFileName VARCHAR(200))
BEGIN
  SELECT r.ReportName, r.ReportXML FROM tblCustomReport r WHERE r.AssemblyName = AssemblyName AND r.XMLFileName = XMLFileName;
END//
CREATE OR REPLACE PROCEDURE QRY_Company_Default(UserID INT)
BEGIN
  SELECT NULL AS CompanyID FROM DUAL WHERE 1 = 0;
END//

-- The hotsheet as it stood at the end of HotsheetDate (entries added by then and not taken off before it).
CREATE OR REPLACE PROCEDURE RPT_Hotsheet(HotsheetDate DATETIME(3), UserID INT, IsFilterApplied BOOLEAN)
BEGIN
  SELECT s.SupplierName AS Supplier, h.StockCode, h.ProductDescription AS Product, h.Reason, h.Action, h.Inserted, h.Updated
    FROM tblHotsheet h LEFT JOIN tblSupplier s ON s.SupplierID = h.SupplierID
   WHERE h.Inserted <= COALESCE(HotsheetDate, NOW(3))
     AND (h.Active = 1 OR h.Updated > COALESCE(HotsheetDate, NOW(3)))
     AND (NOT COALESCE(IsFilterApplied, 0) OR fnReportFilterPasses(UserID, 1, h.SupplierID))
   ORDER BY s.SupplierName, h.StockCode;
END//

-- Corrective actions logged between the dates for a user (FilterBy 1: assigned to or logged by), a group (2: assigned
-- to it) or a supplier (3); OutstandingOnly keeps the open ones. The ids go into TEMP_Selected for the subreports.
CREATE OR REPLACE PROCEDURE RPT_CorrectiveActionDetail(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), FilterBy INT, FilterID INT, OutstandingOnly BOOLEAN)
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND TEMP_Selected.TransactionID IS NULL;
  INSERT INTO TEMP_Selected (UserID, SelectedID)
    SELECT UserID, c.CorrectiveActionID FROM tblCorrectiveAction c
     WHERE c.Deleted = 0 AND c.DateLogged BETWEEN COALESCE(DateFrom, '1900-01-01') AND COALESCE(DateTo, '2100-01-01')
       AND CASE FilterBy WHEN 1 THEN c.AssignUserID = FilterID OR c.LoggedByUserID = FilterID
                         WHEN 2 THEN c.NotificationGroupID = FilterID
                         WHEN 3 THEN c.AssignSupplierID = FilterID
                         ELSE 1 END
       AND (NOT COALESCE(OutstandingOnly, 0) OR c.CAStatusID IN (1, 2, 3, 7));
  SELECT c.CorrectiveActionID, c.CATitle, s.CAStatus, l.LocationName AS Location,
         COALESCE(au.FullName, g.NotificationGroupName, sp.SupplierName) AS AssignedTo, p.PriorityLevel AS Priority,
         c.DateLogged, c.DateDeadline, c.CAReason, c.CARequired, c.ActionTaken, c.DateCompleted
    FROM TEMP_Selected t JOIN tblCorrectiveAction c ON c.CorrectiveActionID = t.SelectedID
    JOIN tblCorrectiveActionStatus s ON s.CAStatusID = c.CAStatusID
    LEFT JOIN tblLocation l ON l.LocationID = c.LocationID
    LEFT JOIN tblUser au ON au.UserID = c.AssignUserID
    LEFT JOIN tblNotificationGroup g ON g.NotificationGroupID = c.NotificationGroupID
    LEFT JOIN tblSupplier sp ON sp.SupplierID = c.AssignSupplierID
    LEFT JOIN tblPriorityLevel p ON p.PriorityLevelID = c.PriorityLevelID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL
   ORDER BY c.DateLogged, c.CorrectiveActionID;
END//
CREATE OR REPLACE PROCEDURE RPT_CorrectiveActionDetail_AuditTrail(UserID INT)
BEGIN
  SELECT r.CorrectiveActionID, r.LockDate AS DateRecorded, COALESCE(s.LockStatusName, CAST(r.LockStatus AS CHAR)) AS Action,
         u.FullName AS `User`, r.MachineName
    FROM TEMP_Selected t JOIN tblRecordLock_CorrectiveAction r ON r.CorrectiveActionID = t.SelectedID
    LEFT JOIN tblRecordLockStatus s ON s.LockStatus = r.LockStatus LEFT JOIN tblUser u ON u.UserID = r.UserID
   WHERE t.UserID = UserID AND t.TransactionID IS NULL ORDER BY r.CorrectiveActionID, r.LockDate, r.RecordLockID;
END//
CREATE OR REPLACE PROCEDURE RPT_CorrectiveActionDetail_AttachmentImages(UserID INT)
BEGIN
  SELECT a.SourceObjectID AS CorrectiveActionID, a.AttachmentID, a.AttachmentTitle, a.AttachmentFileName, a.Attachment
    FROM TEMP_Selected t JOIN tblAttachment a ON a.AttachmentSourceID = 2 AND a.SourceObjectID = t.SelectedID AND a.Deleted = 0
   WHERE t.UserID = UserID AND t.TransactionID IS NULL ORDER BY a.SourceObjectID, a.AttachmentID;
END//
DELIMITER ;

DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_ExportData_Combo()
BEGIN
  SELECT e.ExportTypeID, e.ExportName FROM tblExportData e ORDER BY e.ExportName;
END//
-- An export's definition, by type id or by name.
CREATE OR REPLACE PROCEDURE QRY_ExportData_Filter(ExportType INT, ExportName VARCHAR(200), UserID INT)
BEGIN
  SELECT e.ExportTypeID, e.ExportName, e.ExportCommand, e.PrerequisiteCommands, e.AllowedAssessmentTypesCommand, e.EnableDateFilter,
         e.EnableAssessmentTypeFilter, e.EnableReportFilter, e.EnableReportSorting, e.EnableReportGrouping, e.StartDateOffsetDays,
         e.EndDateOffsetDays, e.DefaultFileName, e.AssemblyName, e.ReportClass, e.ReportFilterType, e.NumberOfGroupByTiers,
         e.NumberOfReportFilterTiers, e.ReportFilterTierOptions
    FROM tblExportData e WHERE e.ExportTypeID = ExportType OR e.ExportName = ExportName;
END//
-- Export: corrective actions logged between the dates (one sheet) and their audit trail (a second sheet).
CREATE OR REPLACE PROCEDURE EXP_CorrectiveActions(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  SELECT c.CorrectiveActionID, c.CATitle, s.CAStatus, l.LocationName AS Location, COALESCE(u.FullName, g.NotificationGroupName) AS AssignedTo,
         c.DateLogged, c.DateDeadline, c.DateCompleted
    FROM tblCorrectiveAction c JOIN tblCorrectiveActionStatus s ON s.CAStatusID = c.CAStatusID
    LEFT JOIN tblLocation l ON l.LocationID = c.LocationID LEFT JOIN tblUser u ON u.UserID = c.AssignUserID
    LEFT JOIN tblNotificationGroup g ON g.NotificationGroupID = c.NotificationGroupID
   WHERE c.Deleted = 0 AND c.DateLogged BETWEEN COALESCE(DateFrom, '1900-01-01') AND COALESCE(DateTo, '2100-01-01')
   ORDER BY c.CorrectiveActionID;
  SELECT r.CorrectiveActionID, r.LockDate AS DateRecorded, COALESCE(st.LockStatusName, CAST(r.LockStatus AS CHAR)) AS Action, u.FullName AS `User`
    FROM tblRecordLock_CorrectiveAction r JOIN tblCorrectiveAction c ON c.CorrectiveActionID = r.CorrectiveActionID
    LEFT JOIN tblRecordLockStatus st ON st.LockStatus = r.LockStatus LEFT JOIN tblUser u ON u.UserID = r.UserID
   WHERE c.Deleted = 0 AND c.DateLogged BETWEEN COALESCE(DateFrom, '1900-01-01') AND COALESCE(DateTo, '2100-01-01')
   ORDER BY r.CorrectiveActionID, r.RecordLockID;
END//
DELIMITER ;
