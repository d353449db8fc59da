-- QC overrides: the actions (9 voids the check, 10 records replaced stock) with the flag and notifications each
-- proposes, their reasons; assessment statuses (011 clsAssessmentAdmin.eAssessmentStatus).
INSERT INTO tblQAAction (QAActionID, QAAction, QAFlagID, Default_QAFlagID, NotifySupplier, NotifyAssessor, NotifyGroup) VALUES
  (1, 'Accept as is', NULL, 1, 0, 0, 0),
  (2, 'Accept with concession', NULL, 2, 1, 0, 1),
  (3, 'Reject', NULL, 3, 1, 1, 0),
  (9, 'Void check', NULL, NULL, 0, 1, 0),
  (10, 'Reject and replace', NULL, 3, 1, 0, 0);
INSERT INTO tblQAActionReason (QAActionReasonID, QAActionReason) VALUES
  (1, 'Customer complaint'), (2, 'Re-inspection'), (3, 'Data entry error');
INSERT INTO tblAssessmentStatus (AssessmentStatusID, AssessmentStatus) VALUES
  (0, 'Unspecified'), (1, 'New'), (2, 'Shelved'), (3, 'Active'), (4, 'Archive'), (5, 'Pending Sign Off'),
  (6, 'Reject Sign Off'), (7, 'Partial Sign Off');
-- The product profile reports on a stock code (clsProductProfileReport.eReportOn.StockCode = report filter 2).
INSERT INTO tblReportFilter (ReportFilterID, ReportFilterName, LookupCommand) VALUES (2, 'Stock Code', 'QRY_ReportFilter_StockCodeList');
-- The AQC check type the AQC summary comparison reports on (frmPrintAQCSummaryComparison uses type 16).
INSERT INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName, AssessmentFormatID) VALUES (16, 'AQC Check', 0);
