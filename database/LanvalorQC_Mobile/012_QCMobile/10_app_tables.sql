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
-- IF NOT EXISTS: the QC core schema (011) may define the same tables first.
CREATE TABLE IF NOT EXISTS tblStockCode (
  StockCodeID INT NOT NULL PRIMARY KEY,
  StockCode VARCHAR(50) NOT NULL,
  StockCodeDescription VARCHAR(200) NOT NULL,
  Deleted BOOLEAN NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS tblAssessment (
  AssessmentID INT NOT NULL PRIMARY KEY,
  AssessmentTypeID INT NOT NULL,
  AssessmentName VARCHAR(200) NOT NULL,
  StockCodeID INT NULL,
  GuidanceID INT NULL,
  DisplayMode INT NOT NULL DEFAULT 0,       -- 011 WinGridSettings.eDisplayMode
  Active BOOLEAN NOT NULL DEFAULT 1
);
-- Question rows: DataTypeID as 026/011 Enumerators.DataType (1 short text ... 12 sample lookup).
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
  DataLookupID INT NULL,                    -- system lookup (9): 1 supplier, 2 stock code
  CustomLookupID INT NULL,                  -- custom lookup (10): its items
  ResponseRequired BOOLEAN NOT NULL DEFAULT 0,
  ScoreCalculationID INT NULL,
  ResponseFormula VARCHAR(500) NULL,        -- [Response(n)], [Score(n)], [Header(n)] tokens
  ScoreFormula VARCHAR(500) NULL,
  GuidanceID INT NULL,
  ShortGuidance VARCHAR(500) NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  CopyRepeatCheck BOOLEAN NOT NULL DEFAULT 0
);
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
-- The samples of a saved check's answers.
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
-- Header rows of a check (supplier, stock code, AWB ...): DataLookupID 1 supplier, 2 stock code (frmAssessment lookups).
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
-- System lookups a header or question row lists from (1 supplier, 2 stock code): SourceCommand names the procedure
-- that gives the items (value, text); clsDataLookup.GetLookupCommand runs it with its parameters derived.
CREATE TABLE IF NOT EXISTS tblDataLookup (
  DataLookupID INT NOT NULL PRIMARY KEY,
  DataLookupName VARCHAR(100) NOT NULL,
  SourceCommand VARCHAR(200) NOT NULL
);
-- The header answers of the check being entered, per user (clsResponse.SaveTempResponseHeader), which the list of
-- checks and the lookups read; and the header rows that look up a target record (none kept: no rows).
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
-- A check's answers: Response holds the answer as text, SourceID a lookup answer's ID; the typed columns hold the
-- answer by data type as clsResponse saves it.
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
-- Footer rows of a check type (none kept for the seeded check) and their answers.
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
