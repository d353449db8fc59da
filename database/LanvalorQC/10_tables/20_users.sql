-- QC central: users, their levels, permissions, sessions, failed log-ons and password history.
CREATE TABLE tblUserLevel (
  UserLevelID INT NOT NULL PRIMARY KEY,
  UserLevelDescription VARCHAR(100) NOT NULL,
  UserLevelOrder INT NOT NULL
);

CREATE TABLE tblUser (
  UserID INT AUTO_INCREMENT PRIMARY KEY,
  UserName VARCHAR(100) NOT NULL,
  FullName VARCHAR(200) NOT NULL,
  Email VARCHAR(200) NULL,
  Company VARCHAR(200) NULL,
  Password VARCHAR(200) NULL,              -- NULL: account locked
  HashType INT NULL,                       -- 026 HashType: 0 Rc4, 1 Md5, 2 Sha2, 3 Bcrypt
  UserLevel INT NOT NULL DEFAULT 3,
  CountryLocaleID INT NULL,
  LeftCompany BOOLEAN NOT NULL DEFAULT 0,
  PasswordChanged DATETIME(3) NULL,
  EULADateAccepted DATETIME(3) NULL,
  CanCheckOutActiveAssessments BOOLEAN NOT NULL DEFAULT 1,
  LocationID INT NULL,
  IsUserGroup BOOLEAN NOT NULL DEFAULT 0,
  Deleted BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE tblUserPermissions (
  UserPermissionID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  PermissionType INT NOT NULL,
  PermissionTitle VARCHAR(200) NOT NULL,
  PermissionAllow BOOLEAN NOT NULL DEFAULT 1
);

CREATE TABLE tblUserLog (
  UserLogID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  Workstation VARCHAR(100) NULL,
  WindowsUser VARCHAR(200) NULL,
  AppName VARCHAR(100) NULL,
  AppVersion VARCHAR(50) NULL,
  LoggedIn DATETIME(3) NOT NULL DEFAULT NOW(3),
  LoggedOut DATETIME(3) NULL
);

CREATE TABLE tblUserFailedLogin (
  UserFailedLoginID INT AUTO_INCREMENT PRIMARY KEY,
  UserName VARCHAR(100) NULL,
  UserID INT NULL,
  AppName VARCHAR(100) NULL,
  IPAddress VARCHAR(50) NULL,
  WorkstationID VARCHAR(100) NULL,
  FailedDate DATETIME(3) NOT NULL DEFAULT NOW(3)
);

CREATE TABLE tblUserPasswordHistory (
  UserPasswordHistoryID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  Password VARCHAR(200) NOT NULL,
  HashType INT NOT NULL,
  DateChanged DATETIME(3) NOT NULL DEFAULT NOW(3)
);
