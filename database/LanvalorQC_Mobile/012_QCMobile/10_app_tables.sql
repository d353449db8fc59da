-- QC Mobile (012 Lanvalor.QC.Mobile) and Flamingo (003): what their jobs need beyond the QC core schema.
-- Loads AFTER the QC core schema of this database (users, config, menu, suppliers, tblAssessmentType, tblResponse,
-- tblQAFlag) and CREATEs IF NOT EXISTS only what the core does not define.

-- Published versions of each program: clsAppUpdate (start-up update check) compares ApplicationVersion with the
-- running version and downloads from InstallPath. No row: no update is offered.
CREATE TABLE IF NOT EXISTS tblApplicationUpdate (
  ApplicationUpdateID INT AUTO_INCREMENT PRIMARY KEY,
  ApplicationEXE VARCHAR(200) NOT NULL,
  ApplicationVersion VARCHAR(50) NOT NULL,
  InstallPath VARCHAR(500) NULL,
  Offline BOOLEAN NOT NULL DEFAULT 1,
  DateReleased DATETIME(3) NOT NULL DEFAULT NOW(3)
);

-- Checks (assessments) as QC Mobile runs them: types, the checks of a type, their header, question and footer rows,
-- sample limits and instruments; and the responses (checks carried out) with their answers and samples.
-- Per-sample limits of a question (frmSamplesDialog CheckRowConstraints): a sample within a constraint's limits takes
-- its QAFlagID (the first such constraint in ConstraintOrder); one outside the green (QAFlagID 1) limits is red (3).
CREATE TABLE IF NOT EXISTS tblAssessmentSampleConstraint (
  AssessmentSampleConstraintID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentQuestionID INT NOT NULL,
  ConstraintOrder INT NOT NULL DEFAULT 0,
  SampleConstraint_Boolean BOOLEAN NULL,
  SampleConstraint_Numeric_Min DECIMAL(18,4) NULL,
  SampleConstraint_Numeric_Max DECIMAL(18,4) NULL,
  SampleConstraint_Formula_Min VARCHAR(500) NULL,
  SampleConstraint_Formula_Max VARCHAR(500) NULL,
  QAFlagID INT NOT NULL
);
-- The limits of a question's answer (frmAssessment CheckRowConstraints): an answer within them takes the constraint's
-- QA flag and Score (the points it takes off the check's 100) and may raise a corrective action of CorrectiveActionTypeID.
CREATE TABLE IF NOT EXISTS tblAssessmentQuestionConstraint (
  AssessmentQuestionConstraintID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentQuestionID INT NOT NULL,
  ConstraintOrder INT NOT NULL DEFAULT 0,
  Constraint_Boolean BOOLEAN NULL,
  Constraint_Numeric_Min DECIMAL(18,4) NULL,
  Constraint_Numeric_Max DECIMAL(18,4) NULL,
  Constraint_Text VARCHAR(500) NULL,
  Constraint_Text_LeftChars INT NULL,
  Constraint_SourceID INT NULL,
  Constraint_Date_TypeID INT NULL,
  Constraint_Date_MinValue INT NULL,
  Constraint_Date_MaxValue INT NULL,
  Constraint_Formula_Min VARCHAR(500) NULL,
  Constraint_Formula_Max VARCHAR(500) NULL,
  QAFlagID INT NOT NULL,
  Score DECIMAL(18,4) NULL,
  ShowHiddenSubQuestions BOOLEAN NOT NULL DEFAULT 0,
  ShortGuidance VARCHAR(500) NULL,
  GuidanceID INT NULL,
  CorrectiveActionTypeID INT NULL
);
-- The score bands of a whole check (frmAssessment CheckAssessmentConstraints): a score within a band gives its flag.
CREATE TABLE IF NOT EXISTS tblAssessmentConstraint (
  AssessmentConstraintID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentID INT NOT NULL,
  AssessmentConstraintTypeID INT NOT NULL DEFAULT 1,
  Constraint_Score_Min DECIMAL(18,4) NULL,
  Constraint_Score_Max DECIMAL(18,4) NULL,
  QAFlagID INT NOT NULL,
  CorrectiveActionTypeID INT NULL,
  Sys_Question VARCHAR(50) NULL
);
CREATE TABLE IF NOT EXISTS tblSampleSummary (
  SampleSummaryID INT NOT NULL PRIMARY KEY,       -- 011 Enumerators.SampleSummaryType
  SampleSummaryName VARCHAR(100) NOT NULL
);
-- Instruments a question may read from: 025 InstrumentHandlerResolver maps InstrumentID 2 to the FTA firmness tester;
-- CommandText "assembly;type;method" is the clsInstrument plug-in path (ReturnType 1 value, 2 table).
CREATE TABLE IF NOT EXISTS tblInstrument (
  InstrumentID INT NOT NULL PRIMARY KEY,
  InstrumentName VARCHAR(200) NOT NULL,
  DataTypeID INT NOT NULL,
  ReturnType INT NOT NULL DEFAULT 1,
  CommandText VARCHAR(500) NULL
);
-- A temporary specification in force for a check until ValidTo, for one supplier or (NULL) all suppliers.
CREATE TABLE IF NOT EXISTS tblAssessmentTempSpec (
  AssessmentTempSpecID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentID INT NOT NULL,
  SupplierID INT NULL,
  ValidFrom DATETIME(3) NOT NULL DEFAULT NOW(3),
  ValidTo DATETIME(3) NOT NULL
);
CREATE TABLE IF NOT EXISTS tblQuantityStandard (
  QuantityStandardID INT AUTO_INCREMENT PRIMARY KEY,
  QuantityFrom INT NOT NULL,
  QuantityTo INT NOT NULL,
  MinQtyChecked INT NOT NULL,
  MinQtyChecked_Reject INT NOT NULL
);
CREATE TABLE IF NOT EXISTS tblQuestionLevel (
  QuestionLevelID INT NOT NULL PRIMARY KEY,
  QuestionLevelName VARCHAR(100) NOT NULL
);
-- System lookups a header or question row lists from (1 supplier, 2 stock code, 3 country of origin): SourceCommand names
-- the procedure that gives the items (value, text); clsDataLookup.GetLookupCommand runs it with its parameters derived.
CREATE TABLE IF NOT EXISTS tblDataLookup (
  DataLookupID INT NOT NULL PRIMARY KEY,
  DataLookupName VARCHAR(100) NOT NULL,
  SourceCommand VARCHAR(200) NOT NULL
);
-- The countries produce comes from (system lookup 3).
CREATE TABLE IF NOT EXISTS tblCountryOfOrigin (
  CountryOfOriginID INT NOT NULL PRIMARY KEY,
  CountryName VARCHAR(100) NOT NULL
);
-- Custom lookups (a question's CustomLookupID) and their items; a lookup the code asks for by name has a SysLookupName.
CREATE TABLE IF NOT EXISTS tblCustomLookup (
  CustomLookupID INT NOT NULL PRIMARY KEY,
  CustomLookupName VARCHAR(100) NOT NULL,
  SysLookupName VARCHAR(100) NULL
);
CREATE TABLE IF NOT EXISTS tblCustomLookupItem (
  CustomLookupItemID INT NOT NULL PRIMARY KEY,
  CustomLookupID INT NOT NULL,
  LookupText VARCHAR(200) NOT NULL,
  QAFlagID INT NULL,
  ItemOrder INT NOT NULL
);
-- The header rows that look up a target record (none kept: no rows).
CREATE TABLE IF NOT EXISTS tblAssessmentHeaderTarget (
  AssessmentHeaderTargetID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentHeaderID INT NOT NULL,
  AssessmentTargetTypeID INT NOT NULL,
  LookupSP VARCHAR(200) NOT NULL,
  SourceObjectColumn VARCHAR(100) NOT NULL
);
-- Guidance texts shown beside a check, a question, a constraint or an instrument (011 clsDataLookup.eGuidanceSource).
CREATE TABLE IF NOT EXISTS tblGuidance (
  GuidanceID INT NOT NULL PRIMARY KEY,
  GuidanceSource INT NOT NULL,
  AssessmentID INT NULL,
  GuidanceDesc VARCHAR(200) NULL,
  GuidanceString LONGTEXT NULL,
  GuidanceURL VARCHAR(500) NULL,
  ProcedureURL VARCHAR(500) NULL,
  SpecificationURL VARCHAR(500) NULL
);
-- A check type: whether its screen opens on the header or the header search (1), and shows the QA action.
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS StartActionID INT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS ShowAction BOOLEAN NOT NULL DEFAULT 0;
-- What runs after a check is saved, completed or given a QC action (clsResponse.PostSaveCompleteAction): type 0 nothing,
-- 1 the SQL statement, 3 the stored procedure named in the matching *Action column.
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS SaveActionType INT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS SaveAction VARCHAR(500) NULL;
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS CompleteActionType INT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS CompleteAction VARCHAR(500) NULL;
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS QCActionActionType INT NOT NULL DEFAULT 0;
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS QCActionAction VARCHAR(500) NULL;
-- A check type whose checks may take the result of an AQC check (type 16) of the same supplier and stock code
-- (clsAssessmentType.CanLinkAQC).
ALTER TABLE tblAssessmentType ADD COLUMN IF NOT EXISTS CanLinkAQC BOOLEAN NOT NULL DEFAULT 0;
-- The corrective action a check type raises by default when an answer takes a QA flag (frmAssessment
-- DoesAssessmentTypeHaveDefaultCorrectiveAction, through 011 clsCorrectiveActionAdmin.GetAssessmentTypeCATypes).
CREATE TABLE IF NOT EXISTS tblAssessmentTypeCAType (
  AssessmentTypeCATypeID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentTypeID INT NOT NULL,
  Question_QAFlagID INT NOT NULL,
  CorrectiveActionTypeID INT NOT NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0
);
-- The find screens of a check type's header (frmHeaderLookup): each runs SourceCommand, whose Lookup_<column> values fill
-- the header rows whose SourceObjectColumn is <column>.
CREATE TABLE IF NOT EXISTS tblHeaderLookup (
  HeaderLookupID INT AUTO_INCREMENT PRIMARY KEY,
  AssessmentTypeID INT NOT NULL,
  HeaderLookupName VARCHAR(200) NOT NULL,
  SourceCommand VARCHAR(200) NOT NULL
);
