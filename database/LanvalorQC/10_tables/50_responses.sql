-- Checks and their answers as the QC overrides (frmResponseAction), the question view (frmViewResponseDetail) and the
-- alert engine's assessment expiry (clsActiveAlert.AutoExpireAssessments) read them. IF NOT EXISTS, with the same
-- columns as QC Mobile's own definitions (LanvalorQC_Mobile/012_QCMobile, which loads after this folder there).

-- Products (stock codes) a check's stock-code header (system look-up 2) names.
CREATE TABLE IF NOT EXISTS tblStockCode (
  StockCodeID INT NOT NULL PRIMARY KEY,
  StockCode VARCHAR(50) NOT NULL,
  StockCodeDescription VARCHAR(200) NOT NULL,
  Deleted BOOLEAN NOT NULL DEFAULT 0
);
-- A check (assessment) of a type, in versions: a temporary version expires on ExpiryDate, putting its previous version
-- back in force and telling the Expired_NotificationGroupID group (011 clsAssessmentAdmin.eAssessmentStatus).
CREATE TABLE IF NOT EXISTS tblAssessment (
  AssessmentID INT NOT NULL PRIMARY KEY,
  AssessmentTypeID INT NOT NULL,
  AssessmentName VARCHAR(200) NOT NULL,
  StockCodeID INT NULL,
  GuidanceID INT NULL,
  DisplayMode INT NOT NULL DEFAULT 0,
  Active BOOLEAN NOT NULL DEFAULT 1,
  Version INT NOT NULL DEFAULT 1,
  AssessmentStatusID INT NOT NULL DEFAULT 3,
  ExpiryDate DATETIME(3) NULL,
  PreviousAssessmentID INT NULL,
  Expired_NotificationGroupID INT NULL
);
CREATE TABLE IF NOT EXISTS tblAssessmentStatus (
  AssessmentStatusID INT NOT NULL PRIMARY KEY,
  AssessmentStatus VARCHAR(50) NOT NULL
);
CREATE TABLE IF NOT EXISTS tblAssessmentQuestion (
  AssessmentQuestionID INT NOT NULL PRIMARY KEY,
  AssessmentID INT NOT NULL,
  QuestionText VARCHAR(500) NOT NULL,
  DataTypeID INT NOT NULL,
  QuestionLevel INT NOT NULL DEFAULT 1,
  QuestionOrder INT NOT NULL DEFAULT 0,
  Acceptable_Numeric_Min DECIMAL(18,4) NULL,
  Acceptable_Numeric_Max DECIMAL(18,4) NULL,
  HasSamples BOOLEAN NOT NULL DEFAULT 0,
  MinSampleCount INT NULL,
  SampleSummaryID INT NULL,
  Sample_DataTypeID INT NULL,
  InstrumentID INT NULL,
  ParentQuestionID INT NULL,
  DataLookupID INT NULL,
  CustomLookupID INT NULL,
  ResponseRequired BOOLEAN NOT NULL DEFAULT 0,
  ScoreCalculationID INT NULL,
  ResponseFormula VARCHAR(500) NULL,
  ScoreFormula VARCHAR(500) NULL,
  GuidanceID INT NULL,
  ShortGuidance VARCHAR(500) NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  CopyRepeatCheck BOOLEAN NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS tblResponseQuestion (
  ResponseQuestionID INT AUTO_INCREMENT PRIMARY KEY,
  ResponseID INT NOT NULL,
  AssessmentQuestionID INT NOT NULL,
  Response VARCHAR(500) NULL,
  SourceID INT NULL,
  Response_Boolean BOOLEAN NULL,
  Response_Date DATETIME(3) NULL,
  Response_Numeric DECIMAL(18,4) NULL,
  QuestionComment LONGTEXT NULL,
  Score DECIMAL(18,4) NULL,
  QAFlagID INT NULL
);
CREATE TABLE IF NOT EXISTS tblResponseQuestionSample (
  ResponseSampleID INT AUTO_INCREMENT PRIMARY KEY,
  ResponseQuestionID INT NULL,
  ResponseID INT NOT NULL,
  AssessmentQuestionID INT NOT NULL,
  SampleNo INT NULL,
  Sample_Numeric DOUBLE NULL,
  Sample_Boolean BOOLEAN NULL,
  Recommended_QAFlagID INT NULL
);
CREATE TABLE IF NOT EXISTS tblAssessmentHeader (
  AssessmentHeaderID INT NOT NULL PRIMARY KEY,
  AssessmentTypeID INT NOT NULL,
  HeaderText VARCHAR(200) NOT NULL,
  DataTypeID INT NOT NULL,
  DataLookupID INT NULL,
  CustomLookupID INT NULL,
  Lookup_DataTypeID INT NULL,
  HeaderOrder INT NOT NULL DEFAULT 0,
  ResponseRequired BOOLEAN NOT NULL DEFAULT 0,
  ClearForNewCheck BOOLEAN NOT NULL DEFAULT 1,
  AllowEdit BOOLEAN NOT NULL DEFAULT 1,
  AllowCopy BOOLEAN NOT NULL DEFAULT 1,
  AllowMultiSelect BOOLEAN NOT NULL DEFAULT 0,
  VariableItem BOOLEAN NOT NULL DEFAULT 0,
  IsMultiCheckUnique BOOLEAN NOT NULL DEFAULT 0,
  SourceObjectColumn VARCHAR(100) NULL
);
CREATE TABLE IF NOT EXISTS tblResponseHeader (
  ResponseHeaderID INT AUTO_INCREMENT PRIMARY KEY,
  ResponseID INT NOT NULL,
  AssessmentHeaderID INT NOT NULL,
  Response VARCHAR(500) NULL,
  SourceID INT NULL,
  Header_Boolean BOOLEAN NULL,
  Header_Date DATETIME(3) NULL,
  Header_Numeric DECIMAL(18,4) NULL
);
CREATE TABLE IF NOT EXISTS tblAssessmentFooter (
  AssessmentFooterID INT NOT NULL PRIMARY KEY,
  AssessmentTypeID INT NOT NULL,
  FooterText VARCHAR(200) NOT NULL,
  DataTypeID INT NOT NULL,
  DataLookupID INT NULL,
  CustomLookupID INT NULL,
  FooterOrder INT NOT NULL DEFAULT 0,
  ResponseRequired BOOLEAN NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS tblResponseFooter (
  ResponseFooterID INT AUTO_INCREMENT PRIMARY KEY,
  ResponseID INT NOT NULL,
  AssessmentFooterID INT NOT NULL,
  Response VARCHAR(500) NULL,
  SourceID INT NULL,
  Footer_Boolean BOOLEAN NULL,
  Footer_Date DATETIME(3) NULL,
  Footer_Numeric DECIMAL(18,4) NULL
);
-- What runs after a QC action (clsResponse.PostSaveCompleteAction(2)): type 0 nothing.
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS QCActionActionType INT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS QCActionAction VARCHAR(500) NULL;

-- QC overrides: the actions a QC manager can take on a check (each with the QA flag and notifications it proposes),
-- their reasons, and each action taken. Action 9 voids the check (reopens or hides it); action 10 records replaced
-- quantities. A check keeps the last action, its replaced quantity, whether its notification went, and Hidden.
CREATE TABLE IF NOT EXISTS tblQAAction (
  QAActionID INT NOT NULL PRIMARY KEY,
  QAAction VARCHAR(100) NOT NULL,
  QAFlagID INT NULL,                     -- offered only for checks of this flag (NULL: any)
  Default_QAFlagID INT NULL,
  NotifySupplier BOOLEAN NOT NULL DEFAULT 0,
  NotifyAssessor BOOLEAN NOT NULL DEFAULT 0,
  NotifyGroup BOOLEAN NOT NULL DEFAULT 0,
  Deleted BOOLEAN NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS tblQAActionReason (
  QAActionReasonID INT NOT NULL PRIMARY KEY,
  QAActionReason VARCHAR(200) NOT NULL,
  Deleted BOOLEAN NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS tblResponseAction (
  ResponseActionID INT AUTO_INCREMENT PRIMARY KEY,
  ResponseID INT NOT NULL,
  QAActionID INT NOT NULL,
  Comments LONGTEXT NULL,
  Action_QAFlagID INT NULL,
  QAActionReasonID INT NULL,
  NotificationGroupID INT NULL,
  NotifySupplier BOOLEAN NOT NULL DEFAULT 0,
  NotifyAssessor BOOLEAN NOT NULL DEFAULT 0,
  UserID INT NOT NULL,
  ActionDate DATETIME(3) NOT NULL DEFAULT NOW(3)
);
ALTER TABLE tblResponse ADD COLUMN IF NOT EXISTS QAActionID INT NULL;
ALTER TABLE tblResponse ADD COLUMN IF NOT EXISTS QuantityReplaced INT NULL;
ALTER TABLE tblResponse ADD COLUMN IF NOT EXISTS NotificationSent BOOLEAN NOT NULL DEFAULT 0;
ALTER TABLE tblResponse ADD COLUMN IF NOT EXISTS Hidden BOOLEAN NOT NULL DEFAULT 0;

-- Scheduled alerts (clsActiveAlert.CreatePeriodAlerts): who (a notification group) gets which report how often
-- (Frequency = clsActiveAlert.eAlertPeriod), or at a time of day; type 1/2 the QC report of the checks since LastSent (ReportType 0/1
-- summary, 2 detailed response report), 3 an automated report; optionally only a type, assessment or QA flag.
CREATE TABLE IF NOT EXISTS tblNotificationSetup (
  NotificationSetupID INT AUTO_INCREMENT PRIMARY KEY,
  NotificationName VARCHAR(200) NOT NULL,
  Frequency INT NOT NULL,
  NotificationTypeID INT NOT NULL DEFAULT 1,
  ReportType INT NULL,
  AutomatedReportID INT NULL,
  AssessmentTypeID INT NULL,
  AssessmentID INT NULL,
  QAFlagID INT NULL,
  NotificationGroupID INT NOT NULL,
  DoNotFilter BOOLEAN NOT NULL DEFAULT 0,
  SendTime TIME NULL,                      -- sent at this time of day (clsActiveAlert.CreateAlertsByTime)
  LastSent DATETIME(3) NULL,
  Active BOOLEAN NOT NULL DEFAULT 1
);

-- Header answers held per user while a check is started, and the supplier/location pairs an AQC summary comparison
-- compares (clsAQCSummaryComparisonReport: AssessmentHeaderID = pair number, Header_SourceID = location,
-- AssessmentTargetTypeID = supplier). Same columns as QC Mobile's.
CREATE TABLE IF NOT EXISTS TEMP_ResponseHeader (
  TempResponseHeaderID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  AssessmentHeaderID INT NOT NULL,
  Header_SourceID INT NULL,
  Header_Text VARCHAR(500) NULL,
  AssessmentTargetTypeID INT NULL,
  SourceObjectID INT NULL,
  SourceObjectText VARCHAR(500) NULL
);
