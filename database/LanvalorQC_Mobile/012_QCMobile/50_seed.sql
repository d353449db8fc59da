-- QC Mobile (012) and Flamingo (003) seed rows: the menu rows that open 012's check screens and 003's report, a check
-- type with a question of each data type the check screen answers, the header rows (supplier, stock code, AWB),
-- sample rules, the FTA firmness tester, and one completed check on an AWB for the trace report.
INSERT INTO tblMenu (MenuID, AppID, ParentID, ResourceID, MenuTitle, MenuAction, MenuOrder, AssessmentTypeID) VALUES
  (300, 2, NULL, 'MNU_Checks', 'Checks', NULL, 0, NULL),
  (301, 2, 300, NULL, 'Intake Check', 'Lanvalor.QC.Mobile.exe;frmAssessment;True;AssessmentTypeID=1', 1, 1),
  (302, 2, 300, 'MNU_BatchCheck', 'Batch Checks', 'Lanvalor.QC.Mobile.exe;frmBatchCheck;True', 2, NULL),
  (310, 2, 120, NULL, 'Trace AWB Report', 'Lanvalor.QC.Cust.Flamingo.dll;frmPrintTraceReport;False', 20, NULL);
-- The inspector's rights to the checks (clsForms: a button needs type 0, a menu item type 1, titled by MenuID).
INSERT INTO tblUserPermissions (UserID, PermissionType, PermissionTitle, PermissionAllow) VALUES (2, 0, '300', 1), (2, 1, '301', 1);

INSERT IGNORE INTO tblSupplier (SupplierID, SupplierCode, SupplierName, Email) VALUES
  (1, 'SUP001', 'Greenfield Growers', 'quality@greenfield.example'),
  (2, 'SUP002', 'Flamingo Farms Kenya', 'qa@flamingofarms.example');

INSERT INTO tblStockCode (StockCodeID, StockCode, StockCodeDescription) VALUES
  (1, 'AVO-HASS-22', 'Avocado Hass size 22'), (2, 'BEAN-FINE-250', 'Fine beans 250g');

-- No customer-specific procedures for the previous checks (option 4 PreviousAssessmentCommand) and the list of checks
-- (option 31 MobileAssessmentCommand): "0".
UPDATE tblConfig SET OptionValue = '0' WHERE OptionID IN (4, 31) AND OptionValue IS NULL;
-- Decimal answers are kept to 2 places (option 198 ufsParamRoundQuestionResponse; unset it reads 0: whole numbers).
UPDATE tblConfig SET OptionValue = '2' WHERE OptionID = 198 AND OptionValue IS NULL;

INSERT INTO tblDataLookup (DataLookupID, DataLookupName, SourceCommand) VALUES
  (1, 'Supplier', 'QRY_DataLookup_Supplier'), (2, 'Stock code', 'QRY_DataLookup_StockCode'), (3, 'Country of origin', 'QRY_DataLookup_Country');
INSERT INTO tblCountryOfOrigin (CountryOfOriginID, CountryName) VALUES (1, 'Kenya'), (2, 'Peru'), (3, 'South Africa'), (4, 'Spain');

INSERT INTO tblQuestionLevel (QuestionLevelID, QuestionLevelName) VALUES (1, 'Question'), (2, 'Sub-question');

INSERT INTO tblSampleSummary (SampleSummaryID, SampleSummaryName) VALUES
  (1, 'Count'), (2, 'Minimum'), (3, 'Maximum'), (4, 'Average'), (5, 'Total'), (6, 'Count of red'), (7, 'Percent red'),
  (8, 'Average ignoring min and max'), (9, 'Percent amber'), (10, 'Count of amber'), (11, 'Average score');

-- InstrumentID 2 is the FTA firmness tester (025 InstrumentHandlerResolver), giving decimal readings. Its reading
-- button (clsInstrument: "assembly;type;shared function" run by RunModuleCode) reads the tester's last maximum firmness
-- through the driver call of 002's FtaOperations.
INSERT INTO tblInstrument (InstrumentID, InstrumentName, DataTypeID, ReturnType, CommandText) VALUES
  (2, 'QUARIBEX FTA firmness tester', 8, 1, 'FtaWcf.Server.exe;FtaOperations;FTAReadMaxFirmness');

INSERT INTO tblQuantityStandard (QuantityFrom, QuantityTo, MinQtyChecked, MinQtyChecked_Reject) VALUES
  (1, 100, 5, 10), (101, 1000, 10, 20), (1001, 1000000, 20, 40);

UPDATE tblAssessmentType SET ProcedureURL = 'http://127.0.0.1/qc/procedures/intake-check.html' WHERE AssessmentTypeID = 1;

INSERT INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder, SourceObjectColumn) VALUES
  (1, 1, 'Supplier', 9, 1, 1, 'SupplierID'), (2, 1, 'Stock code', 9, 2, 2, 'StockCodeID'), (3, 1, 'AWB', 1, NULL, 3, NULL),
  (4, 1, 'Quantity received', 7, NULL, 4, NULL);
-- The header's find screen (tbtnFind): the stock each supplier sends, filling the supplier and stock code.
INSERT INTO tblHeaderLookup (HeaderLookupID, AssessmentTypeID, HeaderLookupName, SourceCommand) VALUES
  (1, 1, 'Supplier stock', 'QRY_HeaderLookup_SupplierStock');

INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, StockCodeID) VALUES
  (1, 1, 'Avocado arrival check', 1);
-- The check's footer (gridFooter, under the comments): the trailer's temperature, its seals, the driver's name.
INSERT INTO tblAssessmentFooter (AssessmentFooterID, AssessmentTypeID, FooterText, DataTypeID, FooterOrder) VALUES
  (1, 1, 'Trailer temperature (C)', 8, 1), (2, 1, 'Trailer seals intact', 2, 2), (3, 1, 'Driver name', 1, 3);

-- One question of each data type: 1 short text, 2 yes/no, 3 date, 4 date and time, 5 time, 6 long text,
-- 7 whole number, 8 decimal (firmness, with samples read by the FTA tester), 9 system lookup, 10 custom lookup.
INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder,
    Acceptable_Numeric_Min, Acceptable_Numeric_Max, HasSamples, MinSampleCount, SampleSummaryID, Sample_DataTypeID, InstrumentID) VALUES
  (1, 1, 'Pallet label code', 1, 1, NULL, NULL, 0, NULL, NULL, NULL, NULL),
  (2, 1, 'Packaging intact', 2, 2, NULL, NULL, 0, NULL, NULL, NULL, NULL),
  (3, 1, 'Packed date', 3, 3, NULL, NULL, 0, NULL, NULL, NULL, NULL),
  (4, 1, 'Arrival date and time', 4, 4, NULL, NULL, 0, NULL, NULL, NULL, NULL),
  (5, 1, 'Time probed', 5, 5, NULL, NULL, 0, NULL, NULL, NULL, NULL),
  (6, 1, 'Inspector notes', 6, 6, NULL, NULL, 0, NULL, NULL, NULL, NULL),
  (7, 1, 'Fruit count per box', 7, 7, 18, 24, 0, NULL, NULL, NULL, NULL),
  (8, 1, 'Firmness (kgf)', 8, 8, 4, 9, 1, 3, 4, 8, 2),
  (9, 1, 'Country of origin', 9, 9, NULL, NULL, 0, NULL, NULL, NULL, NULL),
  (10, 1, 'Ripeness stage', 10, 10, NULL, NULL, 0, NULL, NULL, NULL, NULL);
-- A system lookup's answer is the item's ID (SAVE_ResponseQuestion's Response_SourceID): the question lists its lookup.
UPDATE tblAssessmentQuestion SET DataLookupID = 3 WHERE AssessmentQuestionID = 9;
-- A custom lookup's answer is its item's ID too: Ripeness stage lists custom lookup 1. Lookup 2 names the QAS spec's flags.
UPDATE tblAssessmentQuestion SET CustomLookupID = 1 WHERE AssessmentQuestionID = 10;
INSERT INTO tblCustomLookup (CustomLookupID, CustomLookupName, SysLookupName) VALUES (1, 'Ripeness stage', NULL), (2, 'QAS assessment', 'QAS_Assessment');
INSERT INTO tblCustomLookupItem (CustomLookupItemID, CustomLookupID, LookupText, QAFlagID, ItemOrder) VALUES
  (1, 1, 'Unripe', NULL, 1), (2, 1, 'Breaking', NULL, 2), (3, 1, 'Ripe', NULL, 3), (4, 1, 'Overripe', NULL, 4),
  (5, 2, 'Accept', 1, 1), (6, 2, 'Hold', 2, 2), (7, 2, 'Reject', 3, 3);

-- Firmness samples: 4 to 9 kgf is green, 3 to 4 amber; outside the green limits red.
INSERT INTO tblAssessmentSampleConstraint (AssessmentQuestionID, ConstraintOrder, SampleConstraint_Numeric_Min, SampleConstraint_Numeric_Max, QAFlagID) VALUES
  (8, 1, 4, 9, 1), (8, 2, 3, 4, 2);

-- Answer limits (an answer within one takes its flag and loses its Score points; one that misses a green "pass" limit
-- is red): packaging intact green, damaged red (50 points); 18 to 24 fruit per box green, 16 to 17 amber (25 points);
-- the pallet label must start with 'AVO'. Whole-check bands on the points the answers lose (frmAssessment
-- CheckAssessmentConstraints; the check's score is 100 less them): up to 20 green, up to 40 amber, more red.
-- Damaged packaging raises a corrective action of its own type.
INSERT INTO tblCorrectiveActionType (CorrectiveActionTypeID, CorrectiveActionType) VALUES (3, 'Damaged packaging');
INSERT INTO tblAssessmentQuestionConstraint (AssessmentQuestionID, ConstraintOrder, Constraint_Boolean, Constraint_Numeric_Min,
    Constraint_Numeric_Max, Constraint_Text, Constraint_Text_LeftChars, QAFlagID, Score, ShortGuidance, CorrectiveActionTypeID) VALUES
  (2, 1, 1, NULL, NULL, NULL, NULL, 1, 0, NULL, NULL), (2, 2, 0, NULL, NULL, NULL, NULL, 3, 50, 'Reject damaged packaging.', 3),
  (7, 1, NULL, 18, 24, NULL, NULL, 1, 0, NULL, NULL), (7, 2, NULL, 16, 17, NULL, NULL, 2, 25, 'Undersize count: check the box weight.', NULL),
  (1, 1, NULL, NULL, NULL, 'AVO', 3, 1, 0, 'Pallet labels start with AVO.', NULL);
INSERT INTO tblAssessmentConstraint (AssessmentID, AssessmentConstraintTypeID, Constraint_Score_Min, Constraint_Score_Max, QAFlagID) VALUES
  (1, 1, 0, 20, 1), (1, 1, 20.01, 40, 2), (1, 1, 40.01, NULL, 3);

-- A completed check on AWB 176-12345675 from Flamingo Farms Kenya (for the trace report).
INSERT INTO tblResponse (ResponseID, AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus,
    QuantityReceived, QuantityChecked, Actual_Score, Actual_QAFlagID) VALUES
  (1001, 1, 1, 2, NOW(3) - INTERVAL 1 DAY, NOW(3) - INTERVAL 1 DAY + INTERVAL 20 MINUTE, 1, 240, 10, 92.5, 1);
INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID) VALUES
  (1001, 1, 'Flamingo Farms Kenya', 2), (1001, 2, 'AVO-HASS-22', 1), (1001, 3, '176-12345675', NULL), (1001, 4, '240', NULL);
INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response, Score, QAFlagID) VALUES
  (1001, 7, '21', 10, 1), (1001, 8, '6.4', 10, 1);
INSERT INTO tblResponseFooter (ResponseID, AssessmentFooterID, Response, SourceID, Footer_Boolean, Footer_Date, Footer_Numeric) VALUES
  (1001, 1, NULL, NULL, NULL, NULL, 4.5), (1001, 2, NULL, NULL, 1, NULL, NULL), (1001, 3, 'J. Mwangi', NULL, NULL, NULL, NULL);

-- An AQC check (type 16, which the AQC summary comparison reports on) of the avocados at origin, with its supplier and
-- stock code header, and one green AQC check from Greenfield Growers. The intake check type links to AQC checks: an
-- intake check of Greenfield Growers' avocados offers that AQC check's result (frmPreviousChecks).
INSERT INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder, SourceObjectColumn) VALUES
  (1601, 16, 'Supplier', 9, 1, 1, 'SupplierID'), (1602, 16, 'Stock code', 9, 2, 2, 'StockCodeID');
INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName) VALUES (1601, 16, 'Avocado AQC at origin');
INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder) VALUES
  (1601, 1601, 'Fruit firmness at packing (kgf)', 8, 1);
INSERT INTO tblResponse (ResponseID, ResponseGUID, AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus,
    QuantityReceived, QuantityChecked, Actual_Score, Actual_QAFlagID) VALUES
  (1601, UUID(), 1601, 16, 2, NOW(3) - INTERVAL 2 DAY, NOW(3) - INTERVAL 2 DAY + INTERVAL 15 MINUTE, 1, 480, 20, 100, 1);
INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID) VALUES
  (1601, 1601, 'Greenfield Growers', 1), (1601, 1602, 'AVO-HASS-22 Avocado Hass size 22', 1);
INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response, Response_Numeric, Score, QAFlagID) VALUES (1601, 1601, '6.8', 6.8, 0, 1);
UPDATE tblAssessmentType SET CanLinkAQC = 1 WHERE AssessmentTypeID = 1;
