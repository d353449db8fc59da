-- QC central: tasks and the task list (011 clsTask, clsTaskView, frmLogTask, frmViewTasks).
DELIMITER //
CREATE OR REPLACE VIEW vwTaskRow AS
  SELECT t.TaskID, t.TaskTypeID, t.TaskTitle, t.TaskDescription, t.NotificationGroupID, t.DateStart, t.DateDeadline, t.CAStatusID,
         t.Comments, t.RequiredQuantity, t.DateLogged, t.Logged_UserID, t.Logged_MachineName, t.DateCompleted, t.Completed_UserID,
         t.Completed_MachineName, t.NotificationSent
    FROM tblTask t//
CREATE OR REPLACE PROCEDURE QRY_Task_IndividualList(TaskID INT)
BEGIN
  SELECT * FROM vwTaskRow v WHERE v.TaskID = TaskID;
END//
CREATE OR REPLACE PROCEDURE SAVE_Task(TaskID INT, TaskTypeID INT, TaskTitle VARCHAR(200), TaskDescription VARCHAR(2000),
  NotificationGroupID INT, DateStart DATETIME(3), DateDeadline DATETIME(3), CAStatusID INT, Comments VARCHAR(2000), DateLogged DATETIME(3),
  Logged_UserID INT, Logged_MachineName VARCHAR(100), DateCompleted DATETIME(3), Completed_UserID INT, Completed_MachineName VARCHAR(100))
BEGIN
  DECLARE id INT DEFAULT COALESCE(TaskID, 0);
  IF id = 0 THEN
    INSERT INTO tblTask (TaskTypeID, TaskTitle, TaskDescription, NotificationGroupID, DateStart, DateDeadline, CAStatusID, Comments,
      DateLogged, Logged_UserID, Logged_MachineName, DateCompleted, Completed_UserID, Completed_MachineName)
    VALUES (COALESCE(TaskTypeID, 3), TaskTitle, TaskDescription, NotificationGroupID, DateStart, DateDeadline, COALESCE(CAStatusID, 1), Comments,
      COALESCE(DateLogged, NOW(3)), Logged_UserID, Logged_MachineName, DateCompleted, Completed_UserID, Completed_MachineName);
    SET id = LAST_INSERT_ID();
  ELSE
    UPDATE tblTask t SET t.TaskTitle = TaskTitle, t.TaskDescription = TaskDescription, t.NotificationGroupID = NotificationGroupID,
      t.DateStart = DateStart, t.DateDeadline = DateDeadline, t.CAStatusID = CAStatusID, t.Comments = Comments,
      t.DateCompleted = DateCompleted, t.Completed_UserID = Completed_UserID, t.Completed_MachineName = Completed_MachineName
     WHERE t.TaskID = id;
  END IF;
  SELECT id AS TaskID;
END//
-- Who to tell when a task has failed: the members of its group.
CREATE OR REPLACE PROCEDURE QRY_Task_FailureAlert(TaskID INT)
BEGIN
  SELECT u.UserID, u.FullName, u.Email FROM tblTask t JOIN tblNotificationGroupUser g ON g.NotificationGroupID = t.NotificationGroupID
    JOIN tblUser u ON u.UserID = g.UserID WHERE t.TaskID = TaskID AND t.CAStatusID = 3 AND t.NotificationSent IS NULL AND u.Email IS NOT NULL;
END//
-- Failed tasks whose group has not been told yet (clsActiveAlert.EscalateCorrectiveActions).
CREATE OR REPLACE PROCEDURE QRY_Task_FailureAlertPending()
BEGIN
  SELECT t.TaskID FROM tblTask t WHERE t.CAStatusID = 3 AND t.NotificationSent IS NULL ORDER BY t.TaskID;
END//
CREATE OR REPLACE PROCEDURE UP_Task_NotificationSent(TaskID INT)
BEGIN
  UPDATE tblTask t SET t.NotificationSent = NOW(3) WHERE t.TaskID = TaskID;
END//

-- Fails open scheduled tasks past their deadline (3); then raises one task for every active schedule that is due, for its
-- latest occurrence (missed occurrences are not raised again; deadline DurationHours on), and moves the schedule on to
-- the occurrence after that.
CREATE OR REPLACE PROCEDURE APP_Task_AssessmentSchedule()
BEGIN
  UPDATE tblTask t SET t.CAStatusID = 3 WHERE t.TaskTypeID = 1 AND t.CAStatusID IN (1, 2) AND t.DateDeadline < NOW(3);
  UPDATE tblTaskSchedule s
     SET s.NextDue = DATE_ADD(s.NextDue, INTERVAL FLOOR(TIMESTAMPDIFF(SECOND, s.NextDue, NOW(3)) / (s.IntervalDays * 86400)) * s.IntervalDays DAY)
   WHERE s.Active = 1 AND s.NextDue <= NOW(3) AND s.IntervalDays > 0;
  INSERT INTO tblTask (TaskTypeID, TaskScheduleID, AssessmentTypeID, TaskTitle, TaskDescription, NotificationGroupID, DateStart, DateDeadline,
                       CAStatusID, RequiredQuantity, DateLogged)
    SELECT 1, s.TaskScheduleID, s.AssessmentTypeID, s.TaskTitle, s.TaskDescription, s.NotificationGroupID, s.NextDue,
           DATE_ADD(s.NextDue, INTERVAL s.DurationHours HOUR), 1, s.RequiredQuantity, NOW(3)
      FROM tblTaskSchedule s WHERE s.Active = 1 AND s.NextDue <= NOW(3);
  UPDATE tblTaskSchedule s SET s.NextDue = DATE_ADD(s.NextDue, INTERVAL GREATEST(s.IntervalDays, 1) DAY) WHERE s.Active = 1 AND s.NextDue <= NOW(3);
END//

CREATE OR REPLACE PROCEDURE QRY_TaskView_Combo(UserID INT)
BEGIN
  SELECT v.TaskViewID, v.TaskViewName FROM tblTaskView v ORDER BY v.SortOrder;
END//
CREATE OR REPLACE PROCEDURE QRY_TaskView_SourceCommand(TaskViewID INT)
BEGIN
  SELECT v.SourceCommand FROM tblTaskView v WHERE v.TaskViewID = TaskViewID;
END//
-- Open tasks of the groups the user belongs to.
CREATE OR REPLACE PROCEDURE QRY_TaskView_MyTasks(UserID INT)
BEGIN
  SELECT t.TaskID, t.TaskTitle AS Title, t.TaskDescription AS Description, g.NotificationGroupName AS AssignedTo, s.CAStatus AS Status,
         t.DateStart, t.DateDeadline
    FROM tblTask t JOIN tblCorrectiveActionStatus s ON s.CAStatusID = t.CAStatusID
    LEFT JOIN tblNotificationGroup g ON g.NotificationGroupID = t.NotificationGroupID
   WHERE t.CAStatusID IN (1, 2, 3, 7)
     AND (t.Logged_UserID = UserID OR EXISTS (SELECT 1 FROM tblNotificationGroupUser gu WHERE gu.NotificationGroupID = t.NotificationGroupID AND gu.UserID = UserID))
   ORDER BY t.DateDeadline;
END//
CREATE OR REPLACE PROCEDURE QRY_TaskView_AllTasks(UserID INT)
BEGIN
  SELECT t.TaskID, t.TaskTitle AS Title, t.TaskDescription AS Description, g.NotificationGroupName AS AssignedTo, s.CAStatus AS Status,
         t.DateStart, t.DateDeadline, t.DateCompleted
    FROM tblTask t JOIN tblCorrectiveActionStatus s ON s.CAStatusID = t.CAStatusID
    LEFT JOIN tblNotificationGroup g ON g.NotificationGroupID = t.NotificationGroupID
   ORDER BY t.DateDeadline DESC;
END//
-- Everything waiting for the user: corrective actions (ActionType 1), tasks (2) and unfinished checks (3).
CREATE OR REPLACE PROCEDURE QRY_TaskView_AllMyActions(UserID INT)
BEGIN
  SELECT 1 AS ActionType, c.CorrectiveActionID AS ActionID, 'Corrective action' AS Action, c.CATitle AS Title, s.CAStatus AS Status,
         c.DateLogged, c.DateDeadline
    FROM tblCorrectiveAction c JOIN tblCorrectiveActionStatus s ON s.CAStatusID = c.CAStatusID
   WHERE c.Deleted = 0 AND c.CAStatusID IN (1, 2, 7)
     AND (c.AssignUserID = UserID OR EXISTS (SELECT 1 FROM tblNotificationGroupUser gu WHERE gu.NotificationGroupID = c.NotificationGroupID AND gu.UserID = UserID))
  UNION ALL
  SELECT 2, t.TaskID, 'Task', t.TaskTitle, s.CAStatus, t.DateLogged, t.DateDeadline
    FROM tblTask t JOIN tblCorrectiveActionStatus s ON s.CAStatusID = t.CAStatusID
   WHERE t.CAStatusID IN (1, 2, 3, 7)
     AND (t.Logged_UserID = UserID OR EXISTS (SELECT 1 FROM tblNotificationGroupUser gu WHERE gu.NotificationGroupID = t.NotificationGroupID AND gu.UserID = UserID))
  UNION ALL
  SELECT 3, r.ResponseID, 'Check', a.AssessmentTypeName, 'Incomplete', r.StartDate, NULL
    FROM tblResponse r JOIN tblAssessmentType a ON a.AssessmentTypeID = r.AssessmentTypeID
   WHERE r.UserID = UserID AND r.ResponseStatus = 0 AND r.Deleted = 0
   ORDER BY 7;
END//
CREATE OR REPLACE PROCEDURE QRY_User_OutstandingActions(UserID INT)
BEGIN
  CALL QRY_TaskView_AllMyActions(UserID);
END//
CREATE OR REPLACE PROCEDURE QRY_User_IncompleteChecks(UserID INT)
BEGIN
  SELECT r.ResponseID, a.AssessmentTypeName AS AssessmentType, r.StartDate FROM tblResponse r JOIN tblAssessmentType a ON a.AssessmentTypeID = r.AssessmentTypeID
   WHERE r.UserID = UserID AND r.ResponseStatus = 0 AND r.Deleted = 0 ORDER BY r.StartDate;
END//
-- Checks not yet sent to the server (none on the central database).
CREATE OR REPLACE PROCEDURE SYNC_Warning_Response()
BEGIN
  SELECT r.ResponseID, r.StartDate FROM tblResponse r WHERE 1 = 0;
END//
DELIMITER ;

DELIMITER //
-- The hotsheet: Days 0 gives the entries in force; Days > 0 the entries added, changed or taken off in that many days.
CREATE OR REPLACE PROCEDURE QRY_Hotsheet_List(Days INT)
BEGIN
  SELECT h.HotsheetID, s.SupplierName AS Supplier, h.StockCode, h.ProductDescription AS Product, h.Reason, h.Action,
         IF(h.Active, 'On', 'Off') AS Status, h.Inserted, h.Updated
    FROM tblHotsheet h LEFT JOIN tblSupplier s ON s.SupplierID = h.SupplierID
   WHERE IF(COALESCE(Days, 0) = 0, h.Active = 1,
            GREATEST(h.Inserted, COALESCE(h.Updated, h.Inserted)) >= DATE_SUB(NOW(3), INTERVAL Days DAY))
   ORDER BY GREATEST(h.Inserted, COALESCE(h.Updated, h.Inserted)) DESC;
END//
DELIMITER ;

DELIMITER //
-- View responses (frmViewResponses, frmResponseAction): the assessment types to report on and the checks of a type.
CREATE OR REPLACE PROCEDURE QRY_AssessmentType_ReportCombo(UserID INT)
BEGIN
  SELECT a.AssessmentTypeID, a.AssessmentTypeName AS AssessmentType FROM tblAssessmentType a WHERE a.Deleted = 0 ORDER BY a.AssessmentTypeName;
END//
-- Checks of a type started between the dates (ShowOutstanding: only unfinished ones), newest first, with their result
-- flags (the override is the flag a QC override set) and attachment count.
CREATE OR REPLACE PROCEDURE QRY_Response_PreviousList(AssessmentID INT, AssessmentTypeID INT, DateFrom DATETIME(3), DateTo DATETIME(3),
  DisplayMode INT, ShowOutstanding BOOLEAN, UserID INT)
BEGIN
  SELECT r.ResponseID, r.StartDate, r.EndDate, u.FullName AS `User`, r.Comments,
         r.Recommended_QAFlagID AS Actual_QAFlagID, af.QAFlag AS Actual_QAFlag,
         IF(r.Actual_QAFlagID <=> r.Recommended_QAFlagID, NULL, r.Actual_QAFlagID) AS Override_QAFlagID,
         IF(r.Actual_QAFlagID <=> r.Recommended_QAFlagID, NULL, of.QAFlag) AS Override_QAFlag,
         NULLIF((SELECT COUNT(*) FROM tblAttachment t WHERE t.AttachmentSourceID = 1 AND t.SourceObjectID = r.ResponseID AND t.Deleted = 0), 0) AS NumAttachments
    FROM tblResponse r LEFT JOIN tblUser u ON u.UserID = r.UserID
    LEFT JOIN tblQAFlag af ON af.QAFlagID = r.Recommended_QAFlagID LEFT JOIN tblQAFlag of ON of.QAFlagID = r.Actual_QAFlagID
   WHERE r.Deleted = 0 AND r.AssessmentTypeID = AssessmentTypeID AND (AssessmentID IS NULL OR r.AssessmentID = AssessmentID)
     AND r.StartDate BETWEEN COALESCE(DateFrom, '1900-01-01') AND COALESCE(DateTo, '2100-01-01')
     AND (NOT COALESCE(ShowOutstanding, 0) OR r.ResponseStatus = 0)
   ORDER BY r.StartDate DESC;
END//
CREATE OR REPLACE PROCEDURE UP_Response_Delete(ResponseID INT, UserID INT)
BEGIN
  UPDATE tblResponse r SET r.Deleted = 1 WHERE r.ResponseID = ResponseID;
  UPDATE tblCorrectiveAction c SET c.Deleted = 1 WHERE c.CAStatusID = 1
     AND ((c.CASourceID = 1 AND c.SourceObjectID = ResponseID)
       OR (c.CASourceID = 2 AND c.SourceObjectID IN (SELECT q.ResponseQuestionID FROM tblResponseQuestion q WHERE q.ResponseID = ResponseID)));
END//
CREATE OR REPLACE PROCEDURE QRY_Response_GetAssessmentTypeID(ResponseID INT)
BEGIN
  SELECT r.AssessmentTypeID FROM tblResponse r WHERE r.ResponseID = ResponseID;
END//
DELIMITER ;
