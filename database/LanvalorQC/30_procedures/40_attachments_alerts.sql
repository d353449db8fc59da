-- QC central: attachments (011 clsAttachment, frmAttachments), the alert queue (clsActiveAlert) and the per-user
-- TEMP tables (clsTempData).
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_Attachment_List(SourceID INT, SourceObjectID INT, UserID INT)
BEGIN
  SELECT a.AttachmentID, a.AttachmentSourceID, a.SourceObjectID, a.AttachmentTitle, a.AttachmentFileName, a.Attachment,
         a.AttachmentURL, a.IsTemp, a.LanvalorStorageId
    FROM tblAttachment a WHERE a.AttachmentSourceID = SourceID AND a.SourceObjectID = SourceObjectID AND a.Deleted = 0
   ORDER BY a.AttachmentID;
END//
CREATE OR REPLACE PROCEDURE QRY_Attachment_ResponseList(ResponseID INT)
BEGIN
  SELECT a.AttachmentID, a.AttachmentSourceID, a.SourceObjectID, a.AttachmentTitle, a.AttachmentFileName, a.Attachment,
         a.AttachmentURL, a.IsTemp, a.LanvalorStorageId
    FROM tblAttachment a WHERE a.AttachmentSourceID = 1 AND a.SourceObjectID = ResponseID AND a.Deleted = 0
   ORDER BY a.AttachmentID;
END//
CREATE OR REPLACE PROCEDURE QRY_Attachment_GetAttachment(AttachmentID INT, UserID INT)
BEGIN
  SELECT a.AttachmentID, a.AttachmentTitle, a.AttachmentFileName, a.Attachment FROM tblAttachment a WHERE a.AttachmentID = AttachmentID;
END//
-- A new attachment (no AttachmentID) or a changed one; returns its id.
CREATE OR REPLACE PROCEDURE SAVE_Attachment(UserID INT, AttachmentID INT, AttachmentSourceID INT, SourceObjectID INT,
  AttachmentTitle VARCHAR(500), AttachmentFileName VARCHAR(500), Attachment LONGBLOB, AttachmentURL VARCHAR(1000), IsTemp BOOLEAN,
  LanvalorStorageId CHAR(36))
BEGIN
  DECLARE id INT DEFAULT COALESCE(AttachmentID, 0);
  IF id = 0 THEN
    INSERT INTO tblAttachment (AttachmentSourceID, SourceObjectID, AttachmentTitle, AttachmentFileName, Attachment, AttachmentURL,
      IsTemp, LanvalorStorageId, CreatedByUserID)
    VALUES (AttachmentSourceID, SourceObjectID, AttachmentTitle, AttachmentFileName, Attachment, AttachmentURL,
      COALESCE(IsTemp, 0), LanvalorStorageId, UserID);
    SET id = LAST_INSERT_ID();
  ELSE
    UPDATE tblAttachment a SET a.AttachmentSourceID = AttachmentSourceID, a.SourceObjectID = SourceObjectID, a.AttachmentTitle = AttachmentTitle,
      a.AttachmentFileName = AttachmentFileName, a.Attachment = Attachment, a.AttachmentURL = AttachmentURL, a.IsTemp = COALESCE(IsTemp, 0),
      a.LanvalorStorageId = LanvalorStorageId
     WHERE a.AttachmentID = id;
  END IF;
  SELECT id AS AttachmentID;
END//
CREATE OR REPLACE PROCEDURE UP_Attachment_Delete(AttachmentID INT, UserID INT)
BEGIN
  UPDATE tblAttachment a SET a.Deleted = 1, a.DeletedByUserID = UserID WHERE a.AttachmentID = AttachmentID;
END//

CREATE OR REPLACE PROCEDURE SAVE_Notification(SendFrom VARCHAR(500), SendTo LONGTEXT, SendCC LONGTEXT, Subject VARCHAR(1000),
  MessageBody LONGTEXT, AttachmentTitle VARCHAR(500), Attachment LONGBLOB)
BEGIN
  INSERT INTO tblNotification (SendFrom, SendTo, SendCC, Subject, MessageBody, AttachmentTitle, Attachment)
  VALUES (SendFrom, SendTo, SendCC, Subject, MessageBody, AttachmentTitle, Attachment);
  SELECT LAST_INSERT_ID() AS NotificationID;
END//
CREATE OR REPLACE PROCEDURE UP_Notification_Resend(UserID INT, NotificationID INT)
BEGIN
  UPDATE tblNotification n SET n.DateSent = NULL, n.SendAttempts = 0, n.LastError = NULL WHERE n.NotificationID = NotificationID;
END//

CREATE OR REPLACE PROCEDURE DEL_TEMP_Selected(UserID INT, TransactionId CHAR(36))
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.UserID = UserID AND (TransactionId IS NULL OR TEMP_Selected.TransactionID = TransactionId);
END//
CREATE OR REPLACE PROCEDURE APP_TEMP_Selected(UserID INT, SelectedID INT, SelectedText VARCHAR(500), TransactionID CHAR(36))
BEGIN
  INSERT INTO TEMP_Selected (UserID, SelectedID, SelectedText, TransactionID) VALUES (UserID, SelectedID, SelectedText, TransactionID);
END//
CREATE OR REPLACE PROCEDURE QRY_TEMP_Selected_Count(UserID INT, TransactionId CHAR(36))
BEGIN
  SELECT COUNT(*) FROM TEMP_Selected t WHERE t.UserID = UserID AND (TransactionId IS NULL OR t.TransactionID = TransactionId);
END//
CREATE OR REPLACE PROCEDURE QRY_TEMP_Selected_List(UserID INT, TransactionId CHAR(36))
BEGIN
  SELECT t.TempSelectedID, t.SelectedID, t.SelectedText FROM TEMP_Selected t
   WHERE t.UserID = UserID AND (TransactionId IS NULL OR t.TransactionID = TransactionId) ORDER BY t.TempSelectedID;
END//
CREATE OR REPLACE PROCEDURE DEL_TEMP_SelectedItem(UserID INT, TransactionId CHAR(36))
BEGIN
  DELETE FROM TEMP_SelectedItem WHERE TEMP_SelectedItem.UserID = UserID AND (TransactionId IS NULL OR TEMP_SelectedItem.TransactionID = TransactionId);
END//
CREATE OR REPLACE PROCEDURE APP_TEMP_SelectedItem(UserID INT, SelectedID INT, SelectedText VARCHAR(500), TransactionID CHAR(36))
BEGIN
  INSERT INTO TEMP_SelectedItem (UserID, SelectedID, SelectedText, TransactionID) VALUES (UserID, SelectedID, SelectedText, TransactionID);
END//
CREATE OR REPLACE PROCEDURE QRY_TEMP_SelectedItem_Count(UserID INT, TransactionId CHAR(36))
BEGIN
  SELECT COUNT(*) FROM TEMP_SelectedItem t WHERE t.UserID = UserID AND (TransactionId IS NULL OR t.TransactionID = TransactionId);
END//
CREATE OR REPLACE PROCEDURE QRY_TEMP_SelectedItem_List(UserID INT, TransactionId CHAR(36))
BEGIN
  SELECT t.TempSelectedItemID, t.SelectedID, t.SelectedText FROM TEMP_SelectedItem t
   WHERE t.UserID = UserID AND (TransactionId IS NULL OR t.TransactionID = TransactionId) ORDER BY t.TempSelectedItemID;
END//
CREATE OR REPLACE PROCEDURE APP_TEMP_UserSetting(UserID INT, `key` VARCHAR(200), `value` LONGTEXT)
BEGIN
  INSERT INTO TEMP_UserSetting (UserID, SettingKey, SettingValue) VALUES (UserID, `key`, `value`)
    ON DUPLICATE KEY UPDATE SettingValue = VALUES(SettingValue);
END//
CREATE OR REPLACE PROCEDURE APP_TEMP_ClearTransaction(TransactionID CHAR(36))
BEGIN
  DELETE FROM TEMP_Selected WHERE TEMP_Selected.TransactionID = TransactionID;
  DELETE FROM TEMP_SelectedItem WHERE TEMP_SelectedItem.TransactionID = TransactionID;
END//
CREATE OR REPLACE FUNCTION fnFalse() RETURNS BOOLEAN DETERMINISTIC RETURN 0//
DELIMITER ;

DELIMITER //
-- Alerts waiting to go: not yet sent, and fewer than 3 failed attempts.
CREATE OR REPLACE PROCEDURE QRY_Notification_Pending()
BEGIN
  SELECT n.NotificationID, n.SendFrom, n.SendTo, n.SendCC, n.Subject, n.MessageBody, n.AttachmentTitle, n.Attachment
    FROM tblNotification n WHERE n.DateSent IS NULL AND n.SendAttempts < 3 ORDER BY n.NotificationID;
END//
-- Records a send: sent, or one more failed attempt; AlertFailed tells the caller the alert has now been given up (3 attempts).
CREATE OR REPLACE PROCEDURE UP_Notification_Sent(NotificationID INT, Failed BOOLEAN, OUT AlertFailed BOOLEAN)
BEGIN
  IF COALESCE(Failed, 0) THEN
    UPDATE tblNotification n SET n.SendAttempts = n.SendAttempts + 1 WHERE n.NotificationID = NotificationID;
  ELSE
    UPDATE tblNotification n SET n.DateSent = NOW(3) WHERE n.NotificationID = NotificationID;
  END IF;
  SET AlertFailed = (SELECT n.DateSent IS NULL AND n.SendAttempts >= 3 FROM tblNotification n WHERE n.NotificationID = NotificationID);
END//
DELIMITER ;

DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_AutomatedTask_Pending()
BEGIN
  SELECT t.AutomatedTaskID, t.TaskDescription, t.TaskType, t.CommandText, t.CommandTimeout, t.EnableAlerts
    FROM tblAutomatedTask t
   WHERE t.Active = 1 AND (t.LastCompletion IS NULL OR DATE_ADD(t.LastCompletion, INTERVAL t.IntervalMinutes MINUTE) <= NOW(3))
   ORDER BY t.AutomatedTaskID;
END//
CREATE OR REPLACE PROCEDURE UP_AutomatedTask_LastCompletion(AutomatedTaskID INT)
BEGIN
  UPDATE tblAutomatedTask t SET t.LastCompletion = NOW(3) WHERE t.AutomatedTaskID = AutomatedTaskID;
END//
DELIMITER ;
