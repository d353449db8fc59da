-- QC central: configuration, resources, error log, sync config/log and menu procedures (011 clsConfig, clsResources,
-- clsErrorLog, clsSyncConfig, clsSyncLog, clsMenu).
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_Config_GetSetting(OptionID INT)
BEGIN
  SELECT c.OptionID, c.OptionName, c.OptionValue FROM tblConfig c WHERE c.OptionID = OptionID;
END//
CREATE OR REPLACE PROCEDURE SAVE_Config(OptionID INT, OptionValue LONGTEXT)
BEGIN
  INSERT INTO tblConfig (OptionID, OptionName, OptionValue) VALUES (OptionID, CONCAT('Option', OptionID), OptionValue)
    ON DUPLICATE KEY UPDATE OptionValue = VALUES(OptionValue);
END//
-- A value of a config option as text ('' when absent), for the procedures below.
CREATE OR REPLACE FUNCTION fnConfigValue(pOptionID INT) RETURNS LONGTEXT READS SQL DATA
BEGIN
  RETURN (SELECT OptionValue FROM tblConfig WHERE OptionID = pOptionID);
END//
CREATE OR REPLACE PROCEDURE QRY_CurrentDateTime()
BEGIN
  SELECT NOW(3) AS CurrentDateTime;
END//
CREATE OR REPLACE PROCEDURE RPT_Warehouse_GetBuildDate()
BEGIN
  SELECT NOW(3) AS BuildDate;
END//

-- Locale of a user, or of a culture code when no user is signed in.
CREATE OR REPLACE FUNCTION fnUserLocaleID(pUserID INT, pCode VARCHAR(20)) RETURNS INT READS SQL DATA
BEGIN
  RETURN COALESCE((SELECT CountryLocaleID FROM tblUser WHERE UserID = pUserID),
                  (SELECT CountryLocaleID FROM tblCountryLocale WHERE StringCode = pCode LIMIT 1),
                  (SELECT CountryLocaleID FROM tblCountryLocale WHERE pCode IS NOT NULL AND StringCode = LEFT(pCode, 2) LIMIT 1),
                  1);
END//
CREATE OR REPLACE PROCEDURE QRY_CustomResource_List(UserID INT, CountryLocaleCode VARCHAR(20))
BEGIN
  SELECT r.ResourceName, r.ResourceString FROM tblCustomResource r
   WHERE r.CountryLocaleID IS NULL OR r.CountryLocaleID = fnUserLocaleID(UserID, CountryLocaleCode);
END//
CREATE OR REPLACE PROCEDURE QRY_ResourceLocale_List(UserID INT, CountryLocaleCode VARCHAR(20))
BEGIN
  SELECT r.ResourceName, r.ResourceString FROM tblResourceLocale r
   WHERE r.CountryLocaleID = fnUserLocaleID(UserID, CountryLocaleCode);
END//
CREATE OR REPLACE PROCEDURE QRY_ResourceStrings(UserID INT, CountryLocaleCode VARCHAR(20))
BEGIN
  SELECT r.ResourceAreaName, r.ResourceKeyName, r.ResourceString FROM tblResourceString r
   WHERE r.CountryLocaleID IS NULL OR r.CountryLocaleID = fnUserLocaleID(UserID, CountryLocaleCode);
END//

CREATE OR REPLACE PROCEDURE APP_ErrorLog(ErrorSource VARCHAR(500), ErrorDescription LONGTEXT, StackTrace LONGTEXT,
  AppName VARCHAR(100), AppVersion VARCHAR(50), Workstation VARCHAR(100), UserID INT)
BEGIN
  INSERT INTO tblErrorLog (ErrorSource, ErrorDescription, StackTrace, AppName, AppVersion, Workstation, UserID)
  VALUES (ErrorSource, ErrorDescription, StackTrace, AppName, AppVersion, Workstation, UserID);
END//
CREATE OR REPLACE PROCEDURE QRY_ErrorLog_List(DateFrom DATETIME(3))
BEGIN
  SELECT e.ErrorDate AS Occured, e.ErrorSource, e.ErrorDescription, e.AppName, e.AppVersion, e.Workstation, e.UserID, e.StackTrace
    FROM tblErrorLog e WHERE DateFrom IS NULL OR e.ErrorDate >= DateFrom ORDER BY e.ErrorDate DESC;
END//

CREATE OR REPLACE PROCEDURE SYNC_Config_Get(ConfigName VARCHAR(100))
BEGIN
  SELECT c.ConfigValue FROM SYNC_Config c WHERE c.ConfigName = ConfigName;
END//
CREATE OR REPLACE PROCEDURE SYNC_Config_Save(ConfigName VARCHAR(100), ConfigValue LONGTEXT)
BEGIN
  INSERT INTO SYNC_Config (ConfigName, ConfigValue) VALUES (ConfigName, ConfigValue)
    ON DUPLICATE KEY UPDATE ConfigValue = VALUES(ConfigValue);
END//
CREATE OR REPLACE PROCEDURE SYNC_Log_Save(LogType VARCHAR(10), LogDescription LONGTEXT)
BEGIN
  INSERT INTO SYNC_Log (LogType, LogDescription) VALUES (LogType, LogDescription);
END//
CREATE OR REPLACE PROCEDURE SYNC_Log_View(DateFrom DATETIME(3))
BEGIN
  SELECT l.LogDate AS Logged, l.LogType, l.LogDescription AS Description FROM SYNC_Log l
   WHERE DateFrom IS NULL OR l.LogDate >= DateFrom ORDER BY l.LogDate DESC;
END//
CREATE OR REPLACE PROCEDURE SYNC_SyncLogExists()
BEGIN
  SELECT COUNT(*) > 0 AS SyncLogExists FROM SYNC_Log;
END//

CREATE OR REPLACE PROCEDURE QRY_Menu(AppID INT)
BEGIN
  SELECT m.MenuID, m.ParentID, m.ResourceID AS ResourceName, m.MenuTitle AS Description, m.IconName, m.MenuAction, m.SeperatorBefore, m.MenuOrder, m.AppID
    FROM tblMenu m WHERE m.AppID = AppID OR AppID = 0 ORDER BY m.ParentID IS NOT NULL, m.ParentID, m.MenuOrder;
END//
-- Menus a user may open: administrators all, others those not denied by a MENU_ACCESS permission (type 0, title = MenuID).
CREATE OR REPLACE PROCEDURE QRY_Menu_UserAccess(AppID INT, UserID INT)
BEGIN
  SELECT m.MenuID, m.ParentID, m.ResourceID AS ResourceName, m.MenuTitle AS Description, m.IconName, m.MenuAction, m.SeperatorBefore, m.MenuOrder, m.AppID
    FROM tblMenu m
   WHERE (m.AppID = AppID OR AppID = 0)
     AND NOT EXISTS (SELECT 1 FROM tblUserPermissions p JOIN tblUser u ON u.UserID = p.UserID
                      WHERE p.UserID = UserID AND u.UserLevel <> 1 AND p.PermissionType = 0
                        AND p.PermissionTitle = CAST(m.MenuID AS CHAR) AND p.PermissionAllow = 0)
   ORDER BY m.ParentID IS NOT NULL, m.ParentID, m.MenuOrder;
END//
CREATE OR REPLACE PROCEDURE QRY_Menu_GetMenuID(AssessmentTypeID INT)
BEGIN
  SELECT m.MenuID FROM tblMenu m WHERE m.AssessmentTypeID = AssessmentTypeID LIMIT 1;
END//
DELIMITER ;
