-- QC central: tasks (011 clsTask, frmLogTask), the schedules that raise assessment tasks, the task list views
-- (clsTaskView, frmViewTasks), assessment types and responses, and the hotsheet.
CREATE TABLE tblTaskType (
  TaskTypeID INT NOT NULL PRIMARY KEY,
  TaskType VARCHAR(100) NOT NULL          -- 1 scheduled assessment, 2 system, 3 logged by a user
);
CREATE TABLE tblTask (
  TaskID INT AUTO_INCREMENT PRIMARY KEY,
  TaskTypeID INT NOT NULL,
  TaskScheduleID INT NULL,
  AssessmentTypeID INT NULL,
  TaskTitle VARCHAR(200) NOT NULL,
  TaskDescription VARCHAR(2000) NULL,
  NotificationGroupID INT NULL,
  DateStart DATETIME(3) NULL,
  DateDeadline DATETIME(3) NULL,
  CAStatusID INT NOT NULL DEFAULT 1,
  Comments VARCHAR(2000) NULL,
  RequiredQuantity INT NULL,
  DateLogged DATETIME(3) NOT NULL DEFAULT NOW(3),
  Logged_UserID INT NULL,
  Logged_MachineName VARCHAR(100) NULL,
  DateCompleted DATETIME(3) NULL,
  Completed_UserID INT NULL,
  Completed_MachineName VARCHAR(100) NULL,
  NotificationSent DATETIME(3) NULL
);
-- An assessment to be done every IntervalDays for a group: APP_Task_AssessmentSchedule raises the task when due.
CREATE TABLE tblTaskSchedule (
  TaskScheduleID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentTypeID INT NULL,
  TaskTitle VARCHAR(200) NOT NULL,
  TaskDescription VARCHAR(2000) NULL,
  NotificationGroupID INT NULL,
  RequiredQuantity INT NULL,
  IntervalDays INT NOT NULL,
  DurationHours INT NOT NULL DEFAULT 24,
  NextDue DATETIME(3) NOT NULL,
  Active BOOLEAN NOT NULL DEFAULT 1
);
CREATE TABLE tblTaskView (
  TaskViewID INT NOT NULL PRIMARY KEY,
  TaskViewName VARCHAR(200) NOT NULL,
  SourceCommand VARCHAR(200) NOT NULL,
  SortOrder INT NOT NULL
);

-- Assessment types and responses (checks carried out) as QC Mobile (012) keeps them; its schema of this database
-- (LanvalorQC_Mobile/012_QCMobile) declares the same tables.
CREATE TABLE tblAssessmentType (
  AssessmentTypeID INT NOT NULL PRIMARY KEY,
  AssessmentTypeName VARCHAR(200) NOT NULL,
  AssessmentFormatID INT NOT NULL DEFAULT 0,      -- 011 SystemGlobals.eAssessmentFormat (0 standard)
  ProcedureURL VARCHAR(500) NULL,
  ValidateHeaderSP VARCHAR(200) NULL,
  Deleted BOOLEAN NOT NULL DEFAULT 0
);
CREATE TABLE tblResponse (
  ResponseID INT AUTO_INCREMENT PRIMARY KEY,
  ResponseGUID CHAR(36) NULL,
  AssessmentID INT NOT NULL,
  AssessmentTypeID INT NOT NULL,
  UserID INT NOT NULL,
  StartDate DATETIME(3) NULL,
  EndDate DATETIME(3) NULL,
  ResponseStatus INT NOT NULL DEFAULT 0,       -- 011 clsResponse.eResponseStatus: 0 incomplete, 1 complete
  Comments LONGTEXT NULL,
  QuantityReceived INT NULL,
  QuantityChecked INT NULL,
  QuantityAccepted INT NULL,
  QuantityRejected INT NULL,
  Recommended_Score DECIMAL(18,4) NULL,
  Recommended_QAFlagID INT NULL,
  Actual_Score DECIMAL(18,4) NULL,
  Actual_QAFlagID INT NULL,
  Deleted BOOLEAN NOT NULL DEFAULT 0
);
CREATE TABLE tblQAFlag (
  QAFlagID INT NOT NULL PRIMARY KEY,
  QAFlag VARCHAR(50) NOT NULL,
  Colour VARCHAR(20) NULL
);

-- The hotsheet: suppliers/products under watch, with when each entry was added or last changed (or taken off).
CREATE TABLE tblHotsheet (
  HotsheetID INT AUTO_INCREMENT PRIMARY KEY,
  SupplierID INT NULL,
  StockCode VARCHAR(50) NULL,
  ProductDescription VARCHAR(200) NULL,
  Reason VARCHAR(1000) NULL,
  Action VARCHAR(1000) NULL,
  Inserted DATETIME(3) NOT NULL DEFAULT NOW(3),
  Updated DATETIME(3) NULL,
  Active BOOLEAN NOT NULL DEFAULT 1
);
