-- QC central: log-on, sessions, password rules, EULA and user look-ups (011 clsUser, clsUserAdmin, frmLogin).
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_User_HashedPassword_ByUserName(Username VARCHAR(100))
BEGIN
  SELECT u.Password, u.HashType FROM tblUser u WHERE u.UserName = Username AND u.Deleted = 0;
END//
CREATE OR REPLACE PROCEDURE QRY_User_Details_ByUsername(Username VARCHAR(100))
BEGIN
  SELECT u.UserID, u.UserName, u.FullName, u.Email, u.UserLevel, u.CountryLocaleID, l.StringCode
    FROM tblUser u LEFT JOIN tblCountryLocale l ON l.CountryLocaleID = u.CountryLocaleID
   WHERE u.UserName = Username AND u.Deleted = 0;
END//
CREATE OR REPLACE PROCEDURE QRY_User_GetUserID(UserName VARCHAR(100))
BEGIN
  SELECT u.UserID FROM tblUser u WHERE u.UserName = UserName AND u.Deleted = 0;
END//
CREATE OR REPLACE PROCEDURE QRY_User_GetFullName(UserID INT)
BEGIN
  SELECT u.FullName FROM tblUser u WHERE u.UserID = UserID;
END//
CREATE OR REPLACE PROCEDURE QRY_User_GetUserLevel(UserID INT)
BEGIN
  SELECT l.UserLevelID AS UserLevelId, l.UserLevelDescription
    FROM tblUser u JOIN tblUserLevel l ON l.UserLevelID = u.UserLevel WHERE u.UserID = UserID;
END//
CREATE OR REPLACE PROCEDURE QRY_User_GetUserLevelOrder(UserID INT)
BEGIN
  SELECT l.UserLevelOrder FROM tblUser u JOIN tblUserLevel l ON l.UserLevelID = u.UserLevel WHERE u.UserID = UserID;
END//
CREATE OR REPLACE PROCEDURE QRY_User_CanCheckOutActiveAssessments(UserID INT)
BEGIN
  SELECT u.CanCheckOutActiveAssessments FROM tblUser u WHERE u.UserID = UserID;
END//
CREATE OR REPLACE PROCEDURE QRY_User_GetLeftCompany(UserName VARCHAR(100))
BEGIN
  SELECT CAST(u.LeftCompany AS INT) AS LeftCompany FROM tblUser u WHERE u.UserName = UserName AND u.Deleted = 0;
END//
-- The date the password stops being valid: last change + PasswordValidDays (option 46); none (far future) when 0.
CREATE OR REPLACE PROCEDURE QRY_User_GetPasswordExpiry(UserName VARCHAR(100))
BEGIN
  DECLARE days INT DEFAULT COALESCE(CAST(fnConfigValue(46) AS INT), 0);
  SELECT IF(days > 0, DATE_ADD(COALESCE(u.PasswordChanged, NOW(3)), INTERVAL days DAY), CAST('2100-01-01' AS DATETIME(3))) AS PasswordExpiry
    FROM tblUser u WHERE u.UserName = UserName AND u.Deleted = 0;
END//
-- Failed log-ons since the user's last sign-in or password change.
CREATE OR REPLACE PROCEDURE QRY_User_GetFailedLoginCount(UserID INT)
BEGIN
  SELECT COUNT(*) AS FailedLogins FROM tblUserFailedLogin f JOIN tblUser u ON u.UserName = f.UserName
   WHERE u.UserID = UserID
     AND f.FailedDate > GREATEST(COALESCE(u.PasswordChanged, '1900-01-01'),
                                 COALESCE((SELECT MAX(l.LoggedIn) FROM tblUserLog l WHERE l.UserID = u.UserID), '1900-01-01'));
END//
CREATE OR REPLACE PROCEDURE SAVE_UserFailedLogin(UserName VARCHAR(100), Password VARCHAR(200), AppName VARCHAR(100),
  IPAddress VARCHAR(50), WorkstationID VARCHAR(100))
BEGIN
  INSERT INTO tblUserFailedLogin (UserName, UserID, AppName, IPAddress, WorkstationID)
  VALUES (UserName, (SELECT u.UserID FROM tblUser u WHERE u.UserName = UserName LIMIT 1), AppName, IPAddress, WorkstationID);
END//
CREATE OR REPLACE PROCEDURE UP_User_PasswordToNULL(UserID INT)
BEGIN
  UPDATE tblUser u SET u.Password = NULL WHERE u.UserID = UserID;
END//
-- A new password: the old one goes into the history, the change date restarts expiry and the failed-log-on count.
CREATE OR REPLACE PROCEDURE UP_User_Password(UserName VARCHAR(100), Password VARCHAR(200), HashType INT)
BEGIN
  INSERT INTO tblUserPasswordHistory (UserID, Password, HashType)
    SELECT u.UserID, u.Password, u.HashType FROM tblUser u WHERE u.UserName = UserName AND u.Password IS NOT NULL AND u.HashType IS NOT NULL;
  UPDATE tblUser u SET u.Password = Password, u.HashType = HashType, u.PasswordChanged = NOW(3) WHERE u.UserName = UserName;
END//
-- The passwords a new one must not repeat: the current one and the last NumberOfRecentPasswords (option 50) before it.
CREATE OR REPLACE PROCEDURE QRY_USER_RecentPasswords(UserID INT)
BEGIN
  DECLARE n INT DEFAULT COALESCE(CAST(fnConfigValue(50) AS INT), 0);
  SELECT u.Password, u.HashType FROM tblUser u WHERE u.UserID = UserID AND u.Password IS NOT NULL AND u.HashType IS NOT NULL
  UNION ALL
  SELECT h.Password, h.HashType FROM
    (SELECT h.Password, h.HashType, ROW_NUMBER() OVER (ORDER BY h.DateChanged DESC, h.UserPasswordHistoryID DESC) AS rn
       FROM tblUserPasswordHistory h WHERE h.UserID = UserID) h
   WHERE h.rn <= n;
END//

CREATE OR REPLACE PROCEDURE QRY_User_ActiveSessions(UserID INT, AppName VARCHAR(100), Workstation VARCHAR(100))
BEGIN
  SELECT l.UserLogID, l.Workstation, l.LoggedIn FROM tblUserLog l
   WHERE l.UserID = UserID AND l.AppName = AppName AND l.Workstation <> Workstation AND l.LoggedOut IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_User_TerminateOtherSessions(UserID INT, AppName VARCHAR(100), Workstation VARCHAR(100))
BEGIN
  UPDATE tblUserLog l SET l.LoggedOut = NOW(3)
   WHERE l.UserID = UserID AND l.AppName = AppName AND l.Workstation <> Workstation AND l.LoggedOut IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_User_TerminateMySessions(UserID INT, AppName VARCHAR(100), Workstation VARCHAR(100), WindowsUser VARCHAR(200))
BEGIN
  UPDATE tblUserLog l SET l.LoggedOut = NOW(3)
   WHERE l.UserID = UserID AND l.AppName = AppName AND l.Workstation = Workstation AND l.LoggedOut IS NULL;
END//
CREATE OR REPLACE PROCEDURE APP_UserLog_SignIn(UserID INT, Workstation VARCHAR(100), WindowsUser VARCHAR(200), AppName VARCHAR(100), AppVersion VARCHAR(50))
BEGIN
  INSERT INTO tblUserLog (UserID, Workstation, WindowsUser, AppName, AppVersion) VALUES (UserID, Workstation, WindowsUser, AppName, AppVersion);
  SELECT LAST_INSERT_ID() AS UserLogID;
END//
CREATE OR REPLACE PROCEDURE UP_UserLog_SignOut(UserLogID INT)
BEGIN
  UPDATE tblUserLog l SET l.LoggedOut = NOW(3) WHERE l.UserLogID = UserLogID AND l.LoggedOut IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_UserLog_Active(UserLogID INT)
BEGIN
  SELECT COUNT(*) > 0 AS Active FROM tblUserLog l WHERE l.UserLogID = UserLogID AND l.LoggedOut IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_UserLog_CheckSession(UserID INT, UserLogID INT)
BEGIN
  SELECT COUNT(*) > 0 AS Active FROM tblUserLog l WHERE l.UserLogID = UserLogID AND l.UserID = UserID AND l.LoggedOut IS NULL;
END//
CREATE OR REPLACE PROCEDURE QRY_UserLog_LoggedIn()
BEGIN
  SELECT COUNT(*) AS LoggedIn FROM tblUserLog l WHERE l.LoggedOut IS NULL;
END//

CREATE OR REPLACE PROCEDURE QRY_UserPermissions_Allow(UserID INT)
BEGIN
  SELECT p.UserPermissionID, p.PermissionType, p.PermissionTitle, p.PermissionAllow FROM tblUserPermissions p WHERE p.UserID = UserID;
END//
CREATE OR REPLACE PROCEDURE QRY_User_ListOfAdmins()
BEGIN
  SELECT u.UserID, u.UserName, u.FullName, u.Email FROM tblUser u WHERE u.UserLevel = 1 AND u.Deleted = 0 AND u.LeftCompany = 0;
END//
CREATE OR REPLACE PROCEDURE QRY_User_CurrentAdmin(UserID INT)
BEGIN
  SELECT u.UserID, u.UserName, u.FullName, u.Email, u.Company, u.Password, u.HashType, u.UserLevel, u.CountryLocaleID, u.LeftCompany
    FROM tblUser u WHERE u.UserID = UserID;
END//

CREATE OR REPLACE PROCEDURE QRY_User_EULA(UserID INT)
BEGIN
  SELECT u.UserID, u.EULADateAccepted FROM tblUser u WHERE u.UserID = UserID;
END//
CREATE OR REPLACE PROCEDURE UP_User_EULAAccepted(UserID INT, Accepted BOOLEAN, DateAccepted DATETIME(3))
BEGIN
  UPDATE tblUser u SET u.EULADateAccepted = IF(Accepted, DateAccepted, NULL) WHERE u.UserID = UserID;
END//

CREATE OR REPLACE PROCEDURE QRY_User_Combo(Company VARCHAR(200), ShowUserGroups BOOLEAN)
BEGIN
  SELECT u.UserID, u.FullName, u.UserName, u.Email FROM tblUser u
   WHERE u.Deleted = 0 AND u.LeftCompany = 0 AND (Company IS NULL OR Company = '' OR u.Company = Company)
     AND (COALESCE(ShowUserGroups, 0) = 1 OR u.IsUserGroup = 0)
   ORDER BY u.FullName;
END//
CREATE OR REPLACE PROCEDURE QRY_User_ByLocation(LocationID INT)
BEGIN
  SELECT u.UserID, u.FullName, u.Email FROM tblUser u WHERE u.Deleted = 0 AND (LocationID IS NULL OR u.LocationID = LocationID) ORDER BY u.FullName;
END//
DELIMITER ;
