-- Task types, task list views (frmViewTasks; 012 opens view 3 with "TaskViewID=3"), assessment types, QA flags and
-- one daily scheduled check.
INSERT INTO tblTaskType (TaskTypeID, TaskType) VALUES (1, 'Scheduled assessment'), (2, 'System'), (3, 'User task');
INSERT INTO tblTaskView (TaskViewID, TaskViewName, SourceCommand, SortOrder) VALUES
  (1, 'My open tasks', 'QRY_TaskView_MyTasks', 1), (2, 'All tasks', 'QRY_TaskView_AllTasks', 2), (3, 'All my actions', 'QRY_TaskView_AllMyActions', 3);
INSERT INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName, AssessmentFormatID) VALUES
  (1, 'Intake Check', 0), (2, 'Packhouse Hygiene Audit', 1), (3, 'Shelf Life Check', 2);
INSERT INTO tblQAFlag (QAFlagID, QAFlag, Colour) VALUES (0, 'Unknown', NULL), (1, 'Green', 'Green'), (2, 'Amber', 'Orange'), (3, 'Red', 'Red');
INSERT INTO tblTaskSchedule (AssessmentTypeID, TaskTitle, TaskDescription, NotificationGroupID, IntervalDays, DurationHours, NextDue) VALUES
  (2, 'Daily hygiene audit', 'Complete the packhouse hygiene audit.', 1, 1, 8, DATE_ADD(CURDATE(), INTERVAL 1 DAY));
INSERT INTO tblHotsheet (SupplierID, StockCode, ProductDescription, Reason, Action, Inserted, Updated, Active) VALUES
  (1, 'STRAW250', 'Strawberries 250g', 'Soft fruit found on last three intakes.', 'Check 20 punnets per pallet.', DATE_SUB(NOW(3), INTERVAL 40 DAY), NULL, 1),
  (1, 'LETICE01', 'Iceberg lettuce', 'Browning reported by store.', 'Inspect every pallet.', DATE_SUB(NOW(3), INTERVAL 2 DAY), NULL, 1),
  (1, 'TOMVINE', 'Vine tomatoes', 'Split fruit.', 'None.', DATE_SUB(NOW(3), INTERVAL 60 DAY), DATE_SUB(NOW(3), INTERVAL 1 DAY), 0);
