-- Look-ups of the corrective action jobs: locations, a supplier, notification groups, priorities, statuses (ids as
-- eCorrectiveActionStatus) and their workflow, corrective action types with escalation levels, manager views, filters.
INSERT INTO tblLocation (LocationID, LocationName, UTCOffset) VALUES (1, 'Packhouse 1', 0), (2, 'Cold Store', 0);
INSERT INTO tblSupplier (SupplierID, SupplierCode, SupplierName, Email) VALUES (1, 'SUP001', 'Greenfield Growers', 'quality@greenfield.example');

INSERT INTO tblNotificationGroup (NotificationGroupID, NotificationGroupName, LocationID) VALUES
  (1, 'QC Team', NULL), (2, 'Packhouse Managers', 1);
INSERT INTO tblNotificationGroupUser (NotificationGroupID, UserID) VALUES (1, 1), (1, 2), (2, 1);

INSERT INTO tblPriorityLevel (PriorityLevelID, PriorityLevel, DeadlineHours) VALUES
  (1, 'Critical', 4), (2, 'High', 24), (3, 'Medium', 72), (4, 'Low', 168);

INSERT INTO tblCorrectiveActionStatus (CAStatusID, CAStatus) VALUES
  (1, 'New'), (2, 'In Progress'), (3, 'Failed'), (4, 'Completed'), (5, 'Signed Off'), (6, 'Rejected'), (7, 'Failed (Escalated)'), (8, 'Cancelled');
INSERT INTO tblCorrectiveActionStatusWorkflow (FromCAStatusID, ToCAStatusID, SortOrder) VALUES
  (1, 1, 1), (1, 2, 2), (1, 4, 3), (1, 3, 4), (1, 8, 5),
  (2, 2, 1), (2, 4, 2), (2, 3, 3), (2, 8, 4),
  (3, 3, 1), (3, 2, 2),
  (4, 4, 1), (4, 5, 2), (4, 6, 3),
  (5, 5, 1),
  (6, 6, 1), (6, 2, 2),
  (7, 7, 1), (7, 2, 2), (7, 4, 3),
  (8, 8, 1);

INSERT INTO tblCorrectiveActionType (CorrectiveActionTypeID, CorrectiveActionType) VALUES
  (1, 'Temperature out of range'), (2, 'Foreign body found');
INSERT INTO tblCorrectiveActionEscalation (CorrectiveActionEscalationID, CorrectiveActionTypeID, EscalationLevel, NotificationGroupID,
  AssignUserID, PriorityLevelID, IntervalNumber, IntervalUnit, DefaultReason, DefaultRequired, Mandatory, ReminderAlert, AllowDeadlineOverride) VALUES
  (1, 1, 1, NULL, 2, 2, NULL, NULL, 'Product temperature above the limit.', 'Check the chiller and re-test the product.', 0, 1, 1),
  (2, 1, 2, 2, NULL, 1, 4, 'Hours', NULL, NULL, 0, 0, 0),
  (3, 2, 1, 1, NULL, 1, 2, 'Hours', 'Foreign body found in product.', 'Quarantine the lot and inspect the line.', 1, 0, 0);

INSERT INTO tblRecordLockStatus (LockStatus, LockStatusName) VALUES
  (1, 'Checked out'), (2, 'Created'), (20, 'Updated'), (51, 'Changes saved'), (100, 'Reviewed'), (101, 'Checked in'),
  (121, 'Signed off'), (151, 'Check-out undone'), (201, 'Check-out terminated');

INSERT INTO tblCAMView (CAMViewID, ViewName, SourceCommand, EnableDateFilter, SortOrder) VALUES
  (1, 'My open corrective actions', 'QRY_CAM_MyActions', 0, 1),
  (2, 'All open corrective actions', 'QRY_CAM_OpenActions', 0, 2),
  (3, 'Overdue corrective actions', 'QRY_CAM_OverdueActions', 0, 3),
  (4, 'Completed, awaiting sign-off', 'QRY_CAM_AwaitingSignOff', 0, 4),
  (5, 'All corrective actions logged', 'QRY_CAM_AllActions', 1, 5);

INSERT INTO tblReportFilter (ReportFilterID, ReportFilterName, LookupCommand) VALUES
  (1, 'Supplier', 'QRY_ReportFilter_SupplierList'), (6, 'Location', 'QRY_ReportFilter_LocationList'),
  (11, 'User', 'QRY_ReportFilter_UserList'), (19, 'Corrective Action Status', 'QRY_ReportFilter_CAStatusList');

INSERT INTO tblExportData (ExportTypeID, ExportName, ExportCommand, EnableDateFilter, StartDateOffsetDays, EndDateOffsetDays, DefaultFileName) VALUES
  (10, 'Corrective Actions', 'EXP_CorrectiveActions', 1, -30, 0, 'CorrectiveActions.xlsx');
