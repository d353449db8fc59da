-- QC Mobile (012): the procedures its start-up and check screens call by name.
-- Needed from the QC core (000_qc) for 012's jobs: QRY_Menu returning MenuID, ParentID, ResourceName, Description,
-- IconName (a string, '' for none), MenuAction, SeperatorBefore (011 clsForms.BuildToolStrip reads these names);
-- SYNC_Log_Save with a string LogType (011 clsSyncLog passes 'E'); QRY_QAFlag_GetQAFlagBackColour/ForeColour
-- (011 SystemGlobals.QAFlagColour); and the check procedures of 011 clsResponse/clsDataLookup/BatchCheckResponse.
DELIMITER //
-- clsAppUpdate.GetLatestVersionDetails: the latest published version of the running program.
CREATE OR REPLACE PROCEDURE QRY_ApplicationUpdate_AppList(ApplicationEXE VARCHAR(200), Offline BOOLEAN)
BEGIN
  SELECT a.ApplicationEXE, a.ApplicationVersion, a.InstallPath
    FROM tblApplicationUpdate a
   WHERE a.ApplicationEXE = ApplicationEXE AND (Offline IS NULL OR a.Offline = Offline)
   ORDER BY a.DateReleased DESC, a.ApplicationUpdateID DESC;
END//
DELIMITER ;

DELIMITER //
-- frmAssessment (save/complete with quantity standards on): the least quantity to check for a received quantity;
-- a rejection needs MinQtyChecked_Reject.
CREATE OR REPLACE PROCEDURE QRY_QuantityStandard_GetMinQtyChecked(QuantityReceived INT, Reject BOOLEAN)
BEGIN
  SELECT CASE WHEN Reject THEN q.MinQtyChecked_Reject ELSE q.MinQtyChecked END AS MinQtyChecked
    FROM tblQuantityStandard q
   WHERE QuantityReceived BETWEEN q.QuantityFrom AND q.QuantityTo
   ORDER BY q.QuantityFrom DESC LIMIT 1;
END//
-- frmAssessment CheckAssessmentConstraints: the highest question level (the number of constraint types).
CREATE OR REPLACE PROCEDURE QRY_QuestionLevel_GetMax()
BEGIN
  SELECT MAX(l.QuestionLevelID) FROM tblQuestionLevel l;
END//
-- frmAssessment: the specification guidance of a check; a check for the chosen stock code wins over the general one.
CREATE OR REPLACE PROCEDURE QRY_Assessment_GetGuidanceID(AssessmentID INT, StockCodeID INT)
BEGIN
  SELECT a.GuidanceID FROM tblAssessment a
   WHERE a.AssessmentID = AssessmentID AND a.GuidanceID IS NOT NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_GetProcedureURL(AssessmentTypeID INT)
BEGIN
  SELECT t.ProcedureURL FROM tblAssessmentType t WHERE t.AssessmentTypeID = AssessmentTypeID;
END//
-- frmAssessment: the temporary specifications of a check in force now (the caption names the supplier, or all).
CREATE OR REPLACE PROCEDURE QRY_Assessment_GetTempSpec(AssessmentID INT, UserID INT)
BEGIN
  SELECT 1 AS TempSpec, t.ValidTo, s.SupplierName, CASE WHEN t.SupplierID IS NULL THEN 1 ELSE 0 END AS ShowAllSuppliersText
    FROM tblAssessmentTempSpec t LEFT JOIN tblSupplier s ON s.SupplierID = t.SupplierID
   WHERE t.AssessmentID = AssessmentID AND NOW(3) BETWEEN t.ValidFrom AND t.ValidTo
   ORDER BY t.ValidTo;
END//
-- clsInstrument: an instrument's plug-in command.
CREATE OR REPLACE PROCEDURE QRY_Instrument_GetInstrument(InstrumentID INT)
BEGIN
  SELECT i.InstrumentID, i.InstrumentName, i.DataTypeID, i.ReturnType, i.CommandText
    FROM tblInstrument i WHERE i.InstrumentID = InstrumentID;
END//
-- clsDataLookup.GetInstrumentCommand (frmSamplesDialog): the instruments that give readings of a data type.
CREATE OR REPLACE PROCEDURE QRY_Instrument_Combo(DataTypeID INT)
BEGIN
  SELECT i.InstrumentID, i.InstrumentName FROM tblInstrument i
   WHERE DataTypeID IS NULL OR i.DataTypeID = DataTypeID ORDER BY i.InstrumentName;
END//
-- clsResponseSample (frmSamplesDialog): a question's sample rules.
CREATE OR REPLACE PROCEDURE QRY_AssessmentQuestion_GetSampleSummaryID(AssessmentQuestionID INT)
BEGIN
  SELECT q.SampleSummaryID FROM tblAssessmentQuestion q WHERE q.AssessmentQuestionID = AssessmentQuestionID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentQuestion_GetMinSampleCount(AssessmentQuestionID INT)
BEGIN
  SELECT q.MinSampleCount FROM tblAssessmentQuestion q WHERE q.AssessmentQuestionID = AssessmentQuestionID;
END//
CREATE OR REPLACE PROCEDURE QRY_SampleSummary_Combo()
BEGIN
  SELECT s.SampleSummaryID, s.SampleSummaryName FROM tblSampleSummary s ORDER BY s.SampleSummaryID;
END//
CREATE OR REPLACE PROCEDURE QRY_AssessmentSampleConstraint_List(AssessmentQuestionID INT)
BEGIN
  SELECT c.AssessmentSampleConstraintID, c.AssessmentQuestionID, c.SampleConstraint_Boolean, c.SampleConstraint_Numeric_Min,
         c.SampleConstraint_Numeric_Max, c.SampleConstraint_Formula_Min, c.SampleConstraint_Formula_Max, c.QAFlagID
    FROM tblAssessmentSampleConstraint c
   WHERE c.AssessmentQuestionID = AssessmentQuestionID ORDER BY c.ConstraintOrder, c.AssessmentSampleConstraintID;
END//
DELIMITER ;
