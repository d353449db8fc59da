-- QC central: locations, suppliers, notification groups, corrective actions (types/escalation levels, priorities,
-- status workflow, record-lock audit trail), attachments, notifications (alert queue) and the per-user TEMP tables.
CREATE TABLE tblLocation (
  LocationID INT NOT NULL PRIMARY KEY,
  LocationName VARCHAR(200) NOT NULL,
  UTCOffset DECIMAL(5,2) NULL
);
CREATE TABLE tblSupplier (
  SupplierID INT NOT NULL PRIMARY KEY,
  SupplierCode VARCHAR(50) NOT NULL,
  SupplierName VARCHAR(200) NOT NULL,
  Email VARCHAR(200) NULL
);

CREATE TABLE tblNotificationGroup (
  NotificationGroupID INT NOT NULL PRIMARY KEY,
  NotificationGroupName VARCHAR(200) NOT NULL,
  LocationID INT NULL
);
CREATE TABLE tblNotificationGroupUser (
  NotificationGroupID INT NOT NULL,
  UserID INT NOT NULL,
  PRIMARY KEY (NotificationGroupID, UserID)
);

CREATE TABLE tblPriorityLevel (
  PriorityLevelID INT NOT NULL PRIMARY KEY,
  PriorityLevel VARCHAR(100) NOT NULL,
  DeadlineHours INT NOT NULL
);

CREATE TABLE tblCorrectiveActionStatus (
  CAStatusID INT NOT NULL PRIMARY KEY,
  CAStatus VARCHAR(100) NOT NULL
);
-- The statuses a corrective action may move to from each status (QRY_CorrectiveActionStatus_Combo).
CREATE TABLE tblCorrectiveActionStatusWorkflow (
  FromCAStatusID INT NOT NULL,
  ToCAStatusID INT NOT NULL,
  SortOrder INT NOT NULL,
  PRIMARY KEY (FromCAStatusID, ToCAStatusID)
);

CREATE TABLE tblCorrectiveActionType (
  CorrectiveActionTypeID INT NOT NULL PRIMARY KEY,
  CorrectiveActionType VARCHAR(200) NOT NULL
);
-- Levels of a type: level 1 is where a new corrective action of the type starts; when its deadline passes it moves
-- to the next level (APP_CorrectiveAction_Escalation), or fails escalated after the last.
CREATE TABLE tblCorrectiveActionEscalation (
  CorrectiveActionEscalationID INT NOT NULL PRIMARY KEY,
  CorrectiveActionTypeID INT NOT NULL,
  EscalationLevel INT NOT NULL,
  NotificationGroupID INT NULL,
  AssignUserID INT NULL,
  AssignSupplier INT NULL,
  PriorityLevelID INT NULL,
  IntervalNumber INT NULL,
  IntervalUnit VARCHAR(20) NULL,
  DefaultReason LONGTEXT NULL,
  DefaultRequired LONGTEXT NULL,
  Mandatory BOOLEAN NOT NULL DEFAULT 0,
  ReminderAlert BOOLEAN NOT NULL DEFAULT 0,
  AllowDeadlineOverride BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE tblCorrectiveAction (
  CorrectiveActionID INT AUTO_INCREMENT PRIMARY KEY,
  CASourceID INT NOT NULL,
  SourceObjectID INT NULL,
  CorrectiveActionTypeID INT NULL,
  CorrectiveActionEscalationID INT NULL,
  CATitle VARCHAR(500) NOT NULL,
  CASubTitle VARCHAR(500) NULL,
  CAReason LONGTEXT NULL,
  CARequired LONGTEXT NULL,
  LocationID INT NULL,
  DateOccurred DATETIME(3) NULL,
  DateLogged DATETIME(3) NOT NULL DEFAULT NOW(3),
  LoggedByUserID INT NULL,
  PriorityLevelID INT NULL,
  DateDeadline DATETIME(3) NULL,
  ReminderDate DATETIME(3) NULL,
  NotificationGroupID INT NULL,
  AssignUserID INT NULL,
  AssignSupplierID INT NULL,
  CAStatusID INT NOT NULL DEFAULT 1,
  ActionTaken LONGTEXT NULL,
  Comments LONGTEXT NULL,
  DateCompleted DATETIME(3) NULL,
  Completed_UserID INT NULL,
  Completed_MachineName VARCHAR(100) NULL,
  DateSignedOff DATETIME(3) NULL,
  SignOff_UserID INT NULL,
  SignOff_MachineName VARCHAR(100) NULL,
  DateFailed DATETIME(3) NULL,
  RelatedCorrectiveActionID INT NULL,
  NotificationSent DATETIME(3) NULL,
  ReminderSent DATETIME(3) NULL,
  Deleted BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE tblRecordLock_CorrectiveAction (
  RecordLockID INT AUTO_INCREMENT PRIMARY KEY,
  CorrectiveActionID INT NOT NULL,
  UserID INT NOT NULL,
  LockStatus INT NOT NULL,
  MachineName VARCHAR(100) NULL,
  LockDate DATETIME(3) NOT NULL DEFAULT NOW(3)
);
CREATE TABLE tblRecordLockStatus (
  LockStatus INT NOT NULL PRIMARY KEY,
  LockStatusName VARCHAR(100) NOT NULL
);

-- Corrective Action Manager views: each names the procedure that lists its rows.
CREATE TABLE tblCAMView (
  CAMViewID INT NOT NULL PRIMARY KEY,
  ViewName VARCHAR(200) NOT NULL,
  SourceCommand VARCHAR(200) NOT NULL,
  EnableDateFilter BOOLEAN NOT NULL DEFAULT 0,
  SortOrder INT NOT NULL
);

CREATE TABLE tblAttachment (
  AttachmentID INT AUTO_INCREMENT PRIMARY KEY,
  AttachmentSourceID INT NOT NULL,
  SourceObjectID INT NOT NULL,
  AttachmentTitle VARCHAR(500) NULL,
  AttachmentFileName VARCHAR(500) NULL,
  Attachment LONGBLOB NULL,
  AttachmentURL VARCHAR(1000) NULL,
  IsTemp BOOLEAN NOT NULL DEFAULT 0,
  LanvalorStorageId CHAR(36) NULL,
  CreatedByUserID INT NULL,
  DateCreated DATETIME(3) NOT NULL DEFAULT NOW(3),
  Deleted BOOLEAN NOT NULL DEFAULT 0,
  DeletedByUserID INT NULL
);

-- Alert queue: SAVE_Notification adds a message; SendPendingAlerts e-mails and marks it sent.
CREATE TABLE tblNotification (
  NotificationID INT AUTO_INCREMENT PRIMARY KEY,
  SendFrom VARCHAR(500) NULL,
  SendTo LONGTEXT NOT NULL,
  SendCC LONGTEXT NULL,
  Subject VARCHAR(1000) NOT NULL,
  MessageBody LONGTEXT NULL,
  AttachmentTitle VARCHAR(500) NULL,
  Attachment LONGBLOB NULL,
  DateCreated DATETIME(3) NOT NULL DEFAULT NOW(3),
  DateSent DATETIME(3) NULL,
  SendAttempts INT NOT NULL DEFAULT 0,
  LastError LONGTEXT NULL
);

-- Per-user selections (clsTempData builds DEL_/APP_/QRY_<table>_* names from the table name).
CREATE TABLE TEMP_Selected (
  TempSelectedID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  SelectedID INT NULL,
  SelectedText VARCHAR(500) NULL,
  TransactionID CHAR(36) NULL
);
CREATE TABLE TEMP_SelectedItem (
  TempSelectedItemID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  SelectedID INT NULL,
  SelectedText VARCHAR(500) NULL,
  TransactionID CHAR(36) NULL
);
CREATE TABLE TEMP_UserSetting (
  UserID INT NOT NULL,
  SettingKey VARCHAR(200) NOT NULL,
  SettingValue LONGTEXT NULL,
  PRIMARY KEY (UserID, SettingKey)
);

-- Report filters (eReportFilterID) and the procedure that lists each filter's values.
CREATE TABLE tblReportFilter (
  ReportFilterID INT NOT NULL PRIMARY KEY,
  ReportFilterName VARCHAR(200) NOT NULL,
  LookupCommand VARCHAR(200) NULL
);

-- The user's current report filter (clsReportFilter.ApplyFilter) and layouts stored to replace embedded ones.
CREATE TABLE TEMP_ReportFilter (
  UserID INT NOT NULL PRIMARY KEY,
  DateFrom DATETIME(3) NULL,
  DateTo DATETIME(3) NULL,
  AssessmentTypeID_LIST LONGTEXT NULL,
  ReportFilterID1 INT NULL,
  FilterID_LIST1 LONGTEXT NULL,
  FilterText_LIST1 LONGTEXT NULL,
  ReportFilterID2 INT NULL,
  FilterID_LIST2 LONGTEXT NULL,
  FilterText_LIST2 LONGTEXT NULL,
  TransactionID CHAR(36) NULL
);
CREATE TABLE tblCustomReport (
  CustomReportID INT AUTO_INCREMENT PRIMARY KEY,
  AssemblyName VARCHAR(200) NOT NULL,
  XMLFileName VARCHAR(200) NOT NULL,
  ReportName VARCHAR(200) NOT NULL,
  ReportXML LONGTEXT NOT NULL
);

-- Excel exports (clsExportData): the procedure that returns each export's sheets and what its screen lets the user set.
CREATE TABLE tblExportData (
  ExportTypeID INT NOT NULL PRIMARY KEY,
  ExportName VARCHAR(200) NOT NULL,
  ExportCommand VARCHAR(200) NOT NULL,
  PrerequisiteCommands VARCHAR(1000) NULL,
  AllowedAssessmentTypesCommand VARCHAR(200) NULL,
  EnableDateFilter BOOLEAN NOT NULL DEFAULT 1,
  EnableAssessmentTypeFilter BOOLEAN NOT NULL DEFAULT 0,
  EnableReportFilter BOOLEAN NOT NULL DEFAULT 0,
  EnableReportSorting BOOLEAN NOT NULL DEFAULT 0,
  EnableReportGrouping BOOLEAN NOT NULL DEFAULT 0,
  StartDateOffsetDays INT NULL,
  EndDateOffsetDays INT NULL,
  DefaultFileName VARCHAR(200) NULL,
  AssemblyName VARCHAR(200) NULL,                 -- with ReportClass: the sheets come from that QCReport class instead
  ReportClass VARCHAR(200) NULL,
  ReportFilterType INT NOT NULL DEFAULT 0,
  NumberOfGroupByTiers INT NULL,
  NumberOfReportFilterTiers INT NULL,
  ReportFilterTierOptions VARCHAR(200) NULL
);

-- Automated tasks (clsActiveAlert.RunAutomatedTasks): TaskType 1 runs CommandText as SQL, 2 runs "assembly;module;method";
-- due every IntervalMinutes after the last completion. EnableAlerts 1 mails the monitor on success, 3 on failure.
CREATE TABLE tblAutomatedTask (
  AutomatedTaskID INT AUTO_INCREMENT PRIMARY KEY,
  TaskDescription VARCHAR(200) NOT NULL,
  TaskType INT NOT NULL,
  CommandText LONGTEXT NOT NULL,
  CommandTimeout INT NULL,
  EnableAlerts INT NOT NULL DEFAULT 0,
  IntervalMinutes INT NOT NULL DEFAULT 1440,
  LastCompletion DATETIME(3) NULL,
  Active BOOLEAN NOT NULL DEFAULT 1
);
