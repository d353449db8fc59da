-- QC central: corrective actions (011 clsCorrectiveAction, clsCorrectiveActionManager, clsRecordLock,
-- frmLogCorrectiveAction, frmCorrectiveActionManager, frmCorrectiveActionUpdate) and their look-ups.
DELIMITER //
-- The columns of a corrective action row as the screens bind and SAVE_CorrectiveAction takes them back.
CREATE OR REPLACE VIEW vwCorrectiveActionRow AS
  SELECT c.CorrectiveActionID, c.CASourceID, c.SourceObjectID, c.CorrectiveActionTypeID, c.CorrectiveActionEscalationID,
         c.CATitle, c.CASubTitle, c.CAReason, c.CARequired, c.LocationID, c.DateOccurred, c.DateLogged, c.PriorityLevelID,
         c.DateDeadline, c.ReminderDate, c.NotificationGroupID, c.AssignUserID, c.AssignSupplierID, c.CAStatusID,
         c.ActionTaken, c.Comments, c.DateCompleted, c.Completed_UserID, c.Completed_MachineName, c.DateSignedOff,
         c.SignOff_UserID, c.SignOff_MachineName, CAST(NULL AS INT) AS Postfix
    FROM tblCorrectiveAction c WHERE c.Deleted = 0//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_EmptyList()
BEGIN
  SELECT * FROM vwCorrectiveActionRow WHERE 1 = 0;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_IndividualList(CorrectiveActionID INT)
BEGIN
  SELECT * FROM vwCorrectiveActionRow v WHERE v.CorrectiveActionID = CorrectiveActionID;
END//
-- Corrective actions raised from a response: the response itself (source 1, the response's ID) or one of its
-- questions (source 2, the answer's ResponseQuestionID).
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_ResponseList(ResponseID INT)
BEGIN
  SELECT * FROM vwCorrectiveActionRow v
   WHERE (v.CASourceID = 1 AND v.SourceObjectID = ResponseID)
      OR (v.CASourceID = 2 AND v.SourceObjectID IN (SELECT q.ResponseQuestionID FROM tblResponseQuestion q WHERE q.ResponseID = ResponseID));
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_GetCAStatusID(CorrectiveActionID INT)
BEGIN
  SELECT c.CAStatusID FROM tblCorrectiveAction c WHERE c.CorrectiveActionID = CorrectiveActionID;
END//

CREATE OR REPLACE PROCEDURE SAVE_CorrectiveAction(UserID INT, CorrectiveActionID INT, CASourceID INT, SourceObjectID INT,
  CorrectiveActionTypeID INT, CorrectiveActionEscalationID INT, CATitle VARCHAR(500), CASubTitle VARCHAR(500), CAReason LONGTEXT,
  CARequired LONGTEXT, LocationID INT, DateOccurred DATETIME(3), DateLogged DATETIME(3), PriorityLevelID INT, DateDeadline DATETIME(3),
  ReminderDate DATETIME(3), NotificationGroupID INT, AssignUserID INT, AssignSupplierID INT, CAStatusID INT, ActionTaken LONGTEXT,
  Comments LONGTEXT, DateCompleted DATETIME(3), Completed_UserID INT, Completed_MachineName VARCHAR(100), DateSignedOff DATETIME(3),
  SignOff_UserID INT, SignOff_MachineName VARCHAR(100))
BEGIN
  DECLARE id INT DEFAULT COALESCE(CorrectiveActionID, 0);
  IF CorrectiveActionEscalationID IS NULL AND CorrectiveActionTypeID IS NOT NULL THEN
    SET CorrectiveActionEscalationID = (SELECT e.CorrectiveActionEscalationID FROM tblCorrectiveActionEscalation e
                                         WHERE e.CorrectiveActionTypeID = CorrectiveActionTypeID ORDER BY e.EscalationLevel LIMIT 1);
  END IF;
  IF id = 0 THEN
    INSERT INTO tblCorrectiveAction (CASourceID, SourceObjectID, CorrectiveActionTypeID, CorrectiveActionEscalationID, CATitle, CASubTitle,
      CAReason, CARequired, LocationID, DateOccurred, DateLogged, LoggedByUserID, PriorityLevelID, DateDeadline, ReminderDate,
      NotificationGroupID, AssignUserID, AssignSupplierID, CAStatusID, ActionTaken, Comments, DateCompleted, Completed_UserID,
      Completed_MachineName, DateSignedOff, SignOff_UserID, SignOff_MachineName, DateFailed)
    VALUES (CASourceID, SourceObjectID, CorrectiveActionTypeID, CorrectiveActionEscalationID, CATitle, CASubTitle,
      CAReason, CARequired, LocationID, DateOccurred, COALESCE(DateLogged, NOW(3)), UserID, PriorityLevelID, DateDeadline, ReminderDate,
      NotificationGroupID, AssignUserID, AssignSupplierID, COALESCE(CAStatusID, 1), ActionTaken, Comments, DateCompleted, Completed_UserID,
      Completed_MachineName, DateSignedOff, SignOff_UserID, SignOff_MachineName, IF(CAStatusID = 3, NOW(3), NULL));
    SET id = LAST_INSERT_ID();
  ELSE
    UPDATE tblCorrectiveAction c SET c.CASourceID = CASourceID, c.SourceObjectID = SourceObjectID,
      c.CorrectiveActionTypeID = CorrectiveActionTypeID, c.CorrectiveActionEscalationID = CorrectiveActionEscalationID,
      c.CATitle = CATitle, c.CASubTitle = CASubTitle, c.CAReason = CAReason, c.CARequired = CARequired, c.LocationID = LocationID,
      c.DateOccurred = DateOccurred, c.PriorityLevelID = PriorityLevelID, c.DateDeadline = DateDeadline, c.ReminderDate = ReminderDate,
      c.NotificationGroupID = NotificationGroupID, c.AssignUserID = AssignUserID, c.AssignSupplierID = AssignSupplierID,
      c.DateFailed = IF(CAStatusID = 3 AND c.CAStatusID <> 3, NOW(3), c.DateFailed),
      c.NotificationSent = IF(CAStatusID <=> c.CAStatusID, c.NotificationSent, NULL),   -- a new status is alerted afresh
      c.CAStatusID = CAStatusID, c.ActionTaken = ActionTaken, c.Comments = Comments, c.DateCompleted = DateCompleted,
      c.Completed_UserID = Completed_UserID, c.Completed_MachineName = Completed_MachineName, c.DateSignedOff = DateSignedOff,
      c.SignOff_UserID = SignOff_UserID, c.SignOff_MachineName = SignOff_MachineName
     WHERE c.CorrectiveActionID = id;
  END IF;
  SELECT id AS CorrectiveActionID;
END//

-- Bulk status change from the Corrective Action Manager: CAList is "1, 2, 3".
CREATE OR REPLACE PROCEDURE UP_CorrectiveAction_Multiple(CAStatusID INT, ActionTaken LONGTEXT, Comments LONGTEXT, CAList LONGTEXT,
  DateFailed DATETIME(3), DateCompleted DATETIME(3), Completed_UserID INT, Completed_MachineName VARCHAR(100),
  DateSignedOff DATETIME(3), SignOff_UserID INT, SignOff_MachineName VARCHAR(100))
BEGIN
  UPDATE tblCorrectiveAction c SET c.NotificationSent = IF(CAStatusID <=> c.CAStatusID, c.NotificationSent, NULL), c.CAStatusID = CAStatusID,
      c.ActionTaken = COALESCE(NULLIF(ActionTaken, ''), c.ActionTaken), c.Comments = COALESCE(NULLIF(Comments, ''), c.Comments),
      c.DateFailed = COALESCE(DateFailed, c.DateFailed),
      c.DateCompleted = COALESCE(DateCompleted, c.DateCompleted), c.Completed_UserID = COALESCE(Completed_UserID, c.Completed_UserID),
      c.Completed_MachineName = COALESCE(Completed_MachineName, c.Completed_MachineName),
      c.DateSignedOff = COALESCE(DateSignedOff, c.DateSignedOff), c.SignOff_UserID = COALESCE(SignOff_UserID, c.SignOff_UserID),
      c.SignOff_MachineName = COALESCE(SignOff_MachineName, c.SignOff_MachineName)
   WHERE FIND_IN_SET(c.CorrectiveActionID, REPLACE(CAList, ' ', '')) > 0 AND c.Deleted = 0;
END//
CREATE OR REPLACE PROCEDURE UP_CorrectiveAction_Delete(CorrectiveActionID INT, UserID INT)
BEGIN
  UPDATE tblCorrectiveAction c SET c.Deleted = 1 WHERE c.CorrectiveActionID = CorrectiveActionID;
  UPDATE tblAttachment a SET a.Deleted = 1, a.DeletedByUserID = UserID WHERE a.AttachmentSourceID = 2 AND a.SourceObjectID = CorrectiveActionID;
END//
-- A related corrective action: a copy of the original, new and open, logged now by the user.
CREATE OR REPLACE PROCEDURE APP_CorrectiveAction_Copy(CorrectiveActionID INT, UserID INT)
BEGIN
  INSERT INTO tblCorrectiveAction (CASourceID, SourceObjectID, CorrectiveActionTypeID, CorrectiveActionEscalationID, CATitle, CASubTitle,
    CAReason, CARequired, LocationID, DateOccurred, DateLogged, LoggedByUserID, PriorityLevelID, DateDeadline, NotificationGroupID,
    AssignUserID, AssignSupplierID, CAStatusID, RelatedCorrectiveActionID)
  SELECT 3, c.CorrectiveActionID, c.CorrectiveActionTypeID, c.CorrectiveActionEscalationID, c.CATitle, c.CASubTitle,
    c.CAReason, c.CARequired, c.LocationID, NOW(3), NOW(3), UserID, c.PriorityLevelID, c.DateDeadline, c.NotificationGroupID,
    c.AssignUserID, c.AssignSupplierID, 1, c.CorrectiveActionID
    FROM tblCorrectiveAction c WHERE c.CorrectiveActionID = CorrectiveActionID AND c.Deleted = 0;
  SELECT IF(ROW_COUNT() > 0, LAST_INSERT_ID(), 0) AS CorrectiveActionID;
END//

-- Moves every open corrective action whose deadline has passed to the next escalation level of its type (assignee,
-- priority and a new deadline from that level); one at its last level, or without a type, fails escalated (7).
CREATE OR REPLACE PROCEDURE APP_CorrectiveAction_Escalation()
BEGIN
  UPDATE tblCorrectiveAction c
    JOIN tblCorrectiveActionEscalation cur ON cur.CorrectiveActionEscalationID = c.CorrectiveActionEscalationID
    JOIN tblCorrectiveActionEscalation nxt ON nxt.CorrectiveActionTypeID = cur.CorrectiveActionTypeID AND nxt.EscalationLevel = cur.EscalationLevel + 1
    LEFT JOIN tblPriorityLevel p ON p.PriorityLevelID = COALESCE(nxt.PriorityLevelID, c.PriorityLevelID)
     SET c.CorrectiveActionEscalationID = nxt.CorrectiveActionEscalationID,
         c.NotificationGroupID = IF(nxt.NotificationGroupID IS NULL AND nxt.AssignUserID IS NULL, c.NotificationGroupID, nxt.NotificationGroupID),
         c.AssignUserID = IF(nxt.NotificationGroupID IS NULL AND nxt.AssignUserID IS NULL, c.AssignUserID, nxt.AssignUserID),
         c.PriorityLevelID = COALESCE(nxt.PriorityLevelID, c.PriorityLevelID),
         c.DateDeadline = CASE LOWER(LEFT(nxt.IntervalUnit, 1))
                            WHEN 'm' THEN DATE_ADD(NOW(3), INTERVAL nxt.IntervalNumber MINUTE)
                            WHEN 'h' THEN DATE_ADD(NOW(3), INTERVAL nxt.IntervalNumber HOUR)
                            WHEN 'w' THEN DATE_ADD(NOW(3), INTERVAL nxt.IntervalNumber WEEK)
                            WHEN 'd' THEN DATE_ADD(NOW(3), INTERVAL nxt.IntervalNumber DAY)
                            ELSE DATE_ADD(NOW(3), INTERVAL COALESCE(p.DeadlineHours, 24) HOUR) END,
         c.ReminderDate = NULL, c.ReminderSent = NULL, c.NotificationSent = NULL
   WHERE c.Deleted = 0 AND c.CAStatusID IN (1, 2) AND c.DateDeadline < NOW(3);
  UPDATE tblCorrectiveAction c SET c.CAStatusID = 7, c.DateFailed = NOW(3), c.NotificationSent = NULL
   WHERE c.Deleted = 0 AND c.CAStatusID IN (1, 2) AND c.DateDeadline < NOW(3);
END//

CREATE OR REPLACE PROCEDURE QRY_CorrectiveActionEscalation_List(CorrectiveActionTypeID INT)
BEGIN
  SELECT e.CorrectiveActionEscalationID, e.CorrectiveActionTypeID, e.EscalationLevel, e.NotificationGroupID, e.AssignUserID,
         e.AssignSupplier, e.PriorityLevelID, e.IntervalNumber, e.IntervalUnit, e.DefaultReason, e.DefaultRequired,
         e.Mandatory, e.ReminderAlert, e.AllowDeadlineOverride
    FROM tblCorrectiveActionEscalation e WHERE e.CorrectiveActionTypeID = CorrectiveActionTypeID ORDER BY e.EscalationLevel;
END//
CREATE OR REPLACE PROCEDURE QRY_PriorityLevel_DeadlineDate(Priority INT, CurrentDate DATETIME(3))
BEGIN
  SELECT DATE_ADD(COALESCE(CurrentDate, NOW(3)), INTERVAL p.DeadlineHours HOUR) AS DeadlineDate FROM tblPriorityLevel p WHERE p.PriorityLevelID = Priority;
END//

-- The corrective action and who to tell (the assigned user, the members of the assigned group, the supplier), for its alert.
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_Alert(CorrectiveActionID INT, IsReminderAlert BOOLEAN)
BEGIN
  SELECT c.CorrectiveActionID, s.CAStatus, c.CATitle, c.CASubTitle, c.CAReason, c.CARequired, c.DateLogged, c.DateDeadline,
         l.UTCOffset, e.EscalationLevel, p.PriorityLevel, c.ActionTaken, cu.FullName AS CompletedByUser,
         COALESCE(su.FullName, lu.FullName) AS UserName
    FROM tblCorrectiveAction c
    JOIN tblCorrectiveActionStatus s ON s.CAStatusID = c.CAStatusID
    LEFT JOIN tblLocation l ON l.LocationID = c.LocationID
    LEFT JOIN tblCorrectiveActionEscalation e ON e.CorrectiveActionEscalationID = c.CorrectiveActionEscalationID
    LEFT JOIN tblPriorityLevel p ON p.PriorityLevelID = c.PriorityLevelID
    LEFT JOIN tblUser cu ON cu.UserID = c.Completed_UserID
    LEFT JOIN tblUser su ON su.UserID = c.SignOff_UserID
    LEFT JOIN tblUser lu ON lu.UserID = c.LoggedByUserID
   WHERE c.CorrectiveActionID = CorrectiveActionID;
  SELECT u.UserID, u.FullName, u.Email FROM tblCorrectiveAction c JOIN tblUser u ON u.UserID = c.AssignUserID
   WHERE c.CorrectiveActionID = CorrectiveActionID AND u.Email IS NOT NULL
  UNION
  SELECT u.UserID, u.FullName, u.Email FROM tblCorrectiveAction c
    JOIN tblNotificationGroupUser g ON g.NotificationGroupID = c.NotificationGroupID JOIN tblUser u ON u.UserID = g.UserID
   WHERE c.CorrectiveActionID = CorrectiveActionID AND u.Email IS NOT NULL
  UNION
  SELECT NULL, s.SupplierName, s.Email FROM tblCorrectiveAction c JOIN tblSupplier s ON s.SupplierID = c.AssignSupplierID
   WHERE c.CorrectiveActionID = CorrectiveActionID AND s.Email IS NOT NULL;
END//
CREATE OR REPLACE PROCEDURE UP_CorrectiveAction_NotificationSent(CorrectiveActionID INT, IsReminderAlert BOOLEAN)
BEGIN
  UPDATE tblCorrectiveAction c SET c.NotificationSent = IF(COALESCE(IsReminderAlert, 0), c.NotificationSent, NOW(3)),
                                   c.ReminderSent = IF(COALESCE(IsReminderAlert, 0), NOW(3), c.ReminderSent)
   WHERE c.CorrectiveActionID = CorrectiveActionID;
END//

CREATE OR REPLACE PROCEDURE SAVE_RecordLock_CorrectiveAction(CorrectiveActionID INT, UserID INT, LockStatus INT, MachineName VARCHAR(100))
BEGIN
  INSERT INTO tblRecordLock_CorrectiveAction (CorrectiveActionID, UserID, LockStatus, MachineName) VALUES (CorrectiveActionID, UserID, LockStatus, MachineName);
  SELECT LAST_INSERT_ID() AS RecordLockID;
END//
CREATE OR REPLACE PROCEDURE QRY_RecordLock_CorrectiveActionList(CorrectiveActionID INT)
BEGIN
  SELECT r.LockDate AS DateRecorded, COALESCE(s.LockStatusName, CAST(r.LockStatus AS CHAR)) AS Action, u.FullName AS `User`, r.MachineName
    FROM tblRecordLock_CorrectiveAction r LEFT JOIN tblRecordLockStatus s ON s.LockStatus = r.LockStatus LEFT JOIN tblUser u ON u.UserID = r.UserID
   WHERE r.CorrectiveActionID = CorrectiveActionID ORDER BY r.LockDate, r.RecordLockID;
END//

-- Look-ups of the corrective action screens (value, text).
CREATE OR REPLACE PROCEDURE PM_QRY_Location_Combo(UserID INT)
BEGIN
  SELECT l.LocationID, l.LocationName FROM tblLocation l ORDER BY l.LocationName;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveActionType_Combo()
BEGIN
  SELECT t.CorrectiveActionTypeID, t.CorrectiveActionType FROM tblCorrectiveActionType t ORDER BY t.CorrectiveActionType;
END//
CREATE OR REPLACE PROCEDURE QRY_PriorityLevel_Combo(UserID INT, DoNotTranslate BOOLEAN)
BEGIN
  SELECT p.PriorityLevelID, p.PriorityLevel FROM tblPriorityLevel p ORDER BY p.DeadlineHours;
END//
-- The statuses reachable from a status (a new corrective action starts at 1), the current one first.
CREATE OR REPLACE PROCEDURE QRY_CorrectiveActionStatus_Combo(CAStatusID INT, UserID INT)
BEGIN
  SELECT s.CAStatusID, s.CAStatus FROM tblCorrectiveActionStatusWorkflow w JOIN tblCorrectiveActionStatus s ON s.CAStatusID = w.ToCAStatusID
   WHERE w.FromCAStatusID = COALESCE(NULLIF(CAStatusID, 0), 1) ORDER BY w.SortOrder;
END//
CREATE OR REPLACE PROCEDURE QRY_NotificationGroup_Combo()
BEGIN
  SELECT g.NotificationGroupID, g.NotificationGroupName FROM tblNotificationGroup g ORDER BY g.NotificationGroupName;
END//
CREATE OR REPLACE PROCEDURE QRY_NotificationGroup_ByLocation(LocationID INT)
BEGIN
  SELECT g.NotificationGroupID, g.NotificationGroupName FROM tblNotificationGroup g
   WHERE g.LocationID IS NULL OR g.LocationID = LocationID ORDER BY g.NotificationGroupName;
END//

-- Corrective Action Manager: its views, whether a view filters by date, and the procedure listing a view's rows.
CREATE OR REPLACE PROCEDURE QRY_CorrectiveActionManager_Combo(UserID INT)
BEGIN
  SELECT v.CAMViewID, v.ViewName FROM tblCAMView v ORDER BY v.SortOrder;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveActionManager_EnableDateFilter(CAMViewID INT)
BEGIN
  SELECT v.EnableDateFilter FROM tblCAMView v WHERE v.CAMViewID = CAMViewID;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveActionManager_SourceCommand(CAMViewID INT, UserID INT, ReportFilterID INT, FilterID INT,
  FilterText VARCHAR(500), DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  SELECT v.SourceCommand FROM tblCAMView v WHERE v.CAMViewID = CAMViewID;
END//
-- Rows of the manager's views. Mode: 1 open actions assigned to the user (directly or through a group), 2 all open,
-- 3 overdue, 4 completed awaiting sign-off, 5 all (logged between the dates). Filter: ReportFilterID 6 location,
-- 11 user, 19 status (FilterID the value).
CREATE OR REPLACE PROCEDURE APP_CAM_List(Mode INT, UserID INT, ReportFilterID INT, FilterID INT, DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  SELECT fnFalse() AS `Select`, c.CorrectiveActionID, c.CAStatusID, s.CAStatus AS Status, c.CATitle AS Title,
         c.CASubTitle AS SubTitle, l.LocationName AS Location, COALESCE(au.FullName, g.NotificationGroupName, sp.SupplierName) AS AssignedTo,
         p.PriorityLevel AS Priority, e.EscalationLevel, c.DateLogged, c.DateDeadline, c.DateCompleted
    FROM tblCorrectiveAction c
    JOIN tblCorrectiveActionStatus s ON s.CAStatusID = c.CAStatusID
    LEFT JOIN tblLocation l ON l.LocationID = c.LocationID
    LEFT JOIN tblUser au ON au.UserID = c.AssignUserID
    LEFT JOIN tblNotificationGroup g ON g.NotificationGroupID = c.NotificationGroupID
    LEFT JOIN tblSupplier sp ON sp.SupplierID = c.AssignSupplierID
    LEFT JOIN tblPriorityLevel p ON p.PriorityLevelID = c.PriorityLevelID
    LEFT JOIN tblCorrectiveActionEscalation e ON e.CorrectiveActionEscalationID = c.CorrectiveActionEscalationID
   WHERE c.Deleted = 0
     AND CASE Mode
           WHEN 1 THEN c.CAStatusID IN (1, 2, 7) AND (c.AssignUserID = UserID OR EXISTS (SELECT 1 FROM tblNotificationGroupUser gu
                         WHERE gu.NotificationGroupID = c.NotificationGroupID AND gu.UserID = UserID))
           WHEN 2 THEN c.CAStatusID IN (1, 2, 7)
           WHEN 3 THEN c.CAStatusID IN (1, 2, 7) AND c.DateDeadline < NOW(3)
           WHEN 4 THEN c.CAStatusID = 4
           ELSE (DateFrom IS NULL OR c.DateLogged >= DateFrom) AND (DateTo IS NULL OR c.DateLogged <= DateTo)
         END
     AND CASE COALESCE(NULLIF(FilterID, 0), -1) WHEN -1 THEN 1 ELSE
           CASE ReportFilterID WHEN 6 THEN c.LocationID = FilterID
                               WHEN 11 THEN c.AssignUserID = FilterID OR c.Completed_UserID = FilterID
                               WHEN 19 THEN c.CAStatusID = FilterID
                               ELSE 1 END END
   ORDER BY c.DateDeadline IS NULL, c.DateDeadline, c.CorrectiveActionID;
END//
CREATE OR REPLACE PROCEDURE QRY_CAM_MyActions(UserID INT, ReportFilterID INT, FilterID INT, FilterText VARCHAR(500))
BEGIN
  CALL APP_CAM_List(1, UserID, ReportFilterID, FilterID, NULL, NULL);
END//
CREATE OR REPLACE PROCEDURE QRY_CAM_OpenActions(UserID INT, ReportFilterID INT, FilterID INT, FilterText VARCHAR(500))
BEGIN
  CALL APP_CAM_List(2, UserID, ReportFilterID, FilterID, NULL, NULL);
END//
CREATE OR REPLACE PROCEDURE QRY_CAM_OverdueActions(UserID INT, ReportFilterID INT, FilterID INT, FilterText VARCHAR(500))
BEGIN
  CALL APP_CAM_List(3, UserID, ReportFilterID, FilterID, NULL, NULL);
END//
CREATE OR REPLACE PROCEDURE QRY_CAM_AwaitingSignOff(UserID INT, ReportFilterID INT, FilterID INT, FilterText VARCHAR(500))
BEGIN
  CALL APP_CAM_List(4, UserID, ReportFilterID, FilterID, NULL, NULL);
END//
CREATE OR REPLACE PROCEDURE QRY_CAM_AllActions(UserID INT, ReportFilterID INT, FilterID INT, FilterText VARCHAR(500), DateFrom DATETIME(3), DateTo DATETIME(3))
BEGIN
  CALL APP_CAM_List(5, UserID, ReportFilterID, FilterID, DateFrom, DateTo);
END//
-- The corrective actions a user can see (logged between the dates when a filter is applied) and their attachments.
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_List(UserID INT, DateFrom DATETIME(3), DateTo DATETIME(3), IsFilterApplied BOOLEAN)
BEGIN
  SELECT * FROM vwCorrectiveActionRow v
   WHERE NOT COALESCE(IsFilterApplied, 0) OR ((DateFrom IS NULL OR v.DateLogged >= DateFrom) AND (DateTo IS NULL OR v.DateLogged <= DateTo));
  SELECT s.CAStatusID, s.CAStatus FROM tblCorrectiveActionStatus s ORDER BY s.CAStatusID;
END//

-- Report filters the manager offers (value, text) and the procedure listing each filter's values.
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_Combo(UserID INT, ReportFilterType INT, DoNotTranslate BOOLEAN)
BEGIN
  SELECT f.ReportFilterID, f.ReportFilterName FROM tblReportFilter f ORDER BY f.ReportFilterName;
END//
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_GetLookupCommand(ReportFilterID INT)
BEGIN
  SELECT f.LookupCommand FROM tblReportFilter f WHERE f.ReportFilterID = ReportFilterID;
END//
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_LocationList(UserID INT)
BEGIN
  SELECT l.LocationID, l.LocationName FROM tblLocation l ORDER BY l.LocationName;
END//
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_UserList(UserID INT)
BEGIN
  SELECT u.UserID, u.FullName FROM tblUser u WHERE u.Deleted = 0 ORDER BY u.FullName;
END//
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_CAStatusList(UserID INT)
BEGIN
  SELECT s.CAStatusID, s.CAStatus FROM tblCorrectiveActionStatus s ORDER BY s.CAStatusID;
END//
CREATE OR REPLACE PROCEDURE QRY_ReportFilter_SupplierList(UserID INT)
BEGIN
  SELECT s.SupplierID, s.SupplierName FROM tblSupplier s ORDER BY s.SupplierName;
END//
DELIMITER ;

DELIMITER //
-- The alert engine's queues (clsActiveAlert.EscalateCorrectiveActions): corrective actions whose current status has not
-- been alerted yet (NotificationSent is cleared when the status changes or the action escalates), and reminders due.
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_AlertPending()
BEGIN
  SELECT c.CorrectiveActionID FROM tblCorrectiveAction c WHERE c.Deleted = 0 AND c.CAStatusID IN (1, 2) AND c.NotificationSent IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_CompletePending()
BEGIN
  SELECT c.CorrectiveActionID FROM tblCorrectiveAction c WHERE c.Deleted = 0 AND c.CAStatusID = 4 AND c.NotificationSent IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_SignOffPending()
BEGIN
  SELECT c.CorrectiveActionID FROM tblCorrectiveAction c WHERE c.Deleted = 0 AND c.CAStatusID = 5 AND c.NotificationSent IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_ReminderPending()
BEGIN
  SELECT c.CorrectiveActionID FROM tblCorrectiveAction c
   WHERE c.Deleted = 0 AND c.CAStatusID IN (1, 2) AND c.ReminderDate <= NOW(3) AND c.ReminderSent IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_FailurePending()
BEGIN
  SELECT c.CorrectiveActionID FROM tblCorrectiveAction c WHERE c.Deleted = 0 AND c.CAStatusID IN (3, 7, 8) AND c.NotificationSent IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_CorrectiveAction_Rejected()
BEGIN
  SELECT c.CorrectiveActionID FROM tblCorrectiveAction c WHERE c.Deleted = 0 AND c.CAStatusID = 6 AND c.NotificationSent IS NULL;
END//
DELIMITER ;
