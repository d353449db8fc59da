-- Locales, user levels, the users to sign in with, and the menu rows that open 011's screens.
INSERT INTO tblCountryLocale (CountryLocaleID, CountryLocaleName, StringCode) VALUES
  (1, 'English (United Kingdom)', 'en-GB'), (2, 'English (United States)', 'en-US');

INSERT INTO tblUserLevel (UserLevelID, UserLevelDescription, UserLevelOrder) VALUES
  (1, 'Administrator', 1), (2, 'Manager', 2), (3, 'User', 3);

-- admin / Lanvalor#2026 and qcuser / Lanvalor#2026 (HashType 2: SHA-256 hex, as 026 PasswordHasher makes it; a changed
-- password is stored with the configured type, option 61). The EULA is not yet accepted.
INSERT INTO tblUser (UserID, UserName, FullName, Email, Company, Password, HashType, UserLevel, CountryLocaleID, PasswordChanged, LocationID) VALUES
  (1, 'admin', 'QC Administrator', 'qc.admin@lanvalor.example', 'Lanvalor', '66c462ba2e33c9af7a43746a9c14f2dab5ea1be0f2ee7ed7777804736f13990a', 2, 1, 1, NOW(3), 1),
  (2, 'qcuser', 'QC Inspector', 'qc.inspector@lanvalor.example', 'Lanvalor', '66c462ba2e33c9af7a43746a9c14f2dab5ea1be0f2ee7ed7777804736f13990a', 2, 3, 1, NOW(3), 1);

-- Screens of Lanvalor.QC.Common.dll for QC Mobile (AppID 2) and Office (AppID 1): MenuAction "assembly;form;mdi[;customAction]".
INSERT INTO tblMenu (MenuID, AppID, ParentID, ResourceID, MenuTitle, MenuAction, MenuOrder) VALUES
  (100, 2, NULL, 'MNU_QualityControl', 'Quality Control', NULL, 1),
  (101, 2, 100, 'MNU_ViewTasks', 'Task List', 'Lanvalor.QC.Common.dll;frmViewTasks;True;TaskViewID=3', 1),
  (102, 2, 100, 'MNU_LogTask', 'Log a Task', 'Lanvalor.QC.Common.dll;frmLogTask;False', 2),
  (103, 2, 100, 'MNU_LogCorrectiveAction', 'Log Corrective Action', 'Lanvalor.QC.Common.dll;frmLogCorrectiveAction;False', 3),
  (104, 2, 100, 'MNU_CorrectiveActionManager', 'Corrective Action Manager', 'Lanvalor.QC.Common.dll;frmCorrectiveActionManager;True', 4),
  (105, 2, 100, 'MNU_ResponseAction', 'QC Overrides', 'Lanvalor.QC.Common.dll;frmResponseAction;True', 5),
  (106, 2, 100, 'MNU_ViewResponses', 'View Responses', 'Lanvalor.QC.Common.dll;frmViewResponses;True', 6),
  (107, 2, 100, 'MNU_ViewResponseDetail', 'View Question Responses', 'Lanvalor.QC.Common.dll;frmViewResponseDetail;True', 7),
  (108, 2, 100, 'MNU_ViewHotsheet', 'Hotsheet', 'Lanvalor.QC.Common.dll;frmViewHotsheet;True', 8),
  (110, 2, 100, 'MNU_SyncStockCodeSpecs', 'Offline Specifications', 'Lanvalor.QC.Common.dll;frmSyncStockCodeSpecs;True', 10),
  (111, 2, 100, 'MNU_Diagnostics', 'Diagnostics', 'Lanvalor.QC.Common.dll;frmDiagnostics;True', 11),
  (120, 2, NULL, 'MNU_Reports', 'Reports', NULL, 2),
  (121, 2, 120, 'MNU_PrintHotsheet', 'Hotsheet Report', 'Lanvalor.QC.Common.dll;frmPrintHotsheet;False', 1),
  (122, 2, 120, 'MNU_PrintProductProfile', 'Product Profile', 'Lanvalor.QC.Common.dll;frmPrintProductProfile;False', 2),
  (123, 2, 120, 'MNU_PrintSupplierProfile', 'Supplier Profile', 'Lanvalor.QC.Common.dll;frmPrintSupplierProfile;False', 3),
  (124, 2, 120, 'MNU_PrintSampleReport', 'Sample Report', 'Lanvalor.QC.Common.dll;frmPrintSampleReport;False', 4),
  (125, 2, 120, 'MNU_PrintCADetail', 'Corrective Action Detail', 'Lanvalor.QC.Common.dll;frmPrintCADetail;False', 5),
  (126, 2, 120, 'MNU_PrintAQCSummaryComparison', 'AQC Summary Comparison', 'Lanvalor.QC.Common.dll;frmPrintAQCSummaryComparison;False', 6);
INSERT INTO tblMenu (MenuID, AppID, ParentID, ResourceID, MenuTitle, MenuAction, MenuOrder)
  SELECT MenuID + 100, 1, IF(ParentID IS NULL, NULL, ParentID + 100), ResourceID, MenuTitle, MenuAction, MenuOrder FROM tblMenu WHERE AppID = 2;
UPDATE tblMenu SET IconName = IF(MenuTitle = 'Reports', 'icon_reports', 'icon_assessments') WHERE ParentID IS NULL;
