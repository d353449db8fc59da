-- QC central: system tables of 011 Lanvalor.QC.Common (configuration, resources, error and sync logs, menu).
CREATE TABLE tblConfig (
  OptionID INT NOT NULL PRIMARY KEY,
  OptionName VARCHAR(100) NOT NULL,
  OptionValue LONGTEXT NULL
);

CREATE TABLE tblCountryLocale (
  CountryLocaleID INT NOT NULL PRIMARY KEY,
  CountryLocaleName VARCHAR(100) NOT NULL,
  StringCode VARCHAR(20) NOT NULL
);

-- Text for a resource name, per locale (QRY_ResourceLocale_List) or overriding it for everyone (QRY_CustomResource_List).
CREATE TABLE tblResourceLocale (
  ResourceLocaleID INT AUTO_INCREMENT PRIMARY KEY,
  CountryLocaleID INT NOT NULL,
  ResourceName VARCHAR(200) NOT NULL,
  ResourceString LONGTEXT NOT NULL
);
CREATE TABLE tblCustomResource (
  CustomResourceID INT AUTO_INCREMENT PRIMARY KEY,
  CountryLocaleID INT NULL,
  ResourceName VARCHAR(200) NOT NULL,
  ResourceString LONGTEXT NOT NULL
);
CREATE TABLE tblResourceString (
  ResourceStringID INT AUTO_INCREMENT PRIMARY KEY,
  CountryLocaleID INT NULL,
  ResourceAreaName VARCHAR(200) NOT NULL,
  ResourceKeyName VARCHAR(200) NOT NULL,
  ResourceString LONGTEXT NOT NULL
);

CREATE TABLE tblErrorLog (
  ErrorLogID INT AUTO_INCREMENT PRIMARY KEY,
  ErrorDate DATETIME(3) NOT NULL DEFAULT NOW(3),
  ErrorSource VARCHAR(500) NULL,
  ErrorDescription LONGTEXT NULL,
  StackTrace LONGTEXT NULL,
  AppName VARCHAR(100) NULL,
  AppVersion VARCHAR(50) NULL,
  Workstation VARCHAR(100) NULL,
  UserID INT NULL
);

CREATE TABLE SYNC_Config (
  ConfigName VARCHAR(100) NOT NULL PRIMARY KEY,
  ConfigValue LONGTEXT NULL
);
CREATE TABLE SYNC_Log (
  SyncLogID INT AUTO_INCREMENT PRIMARY KEY,
  LogDate DATETIME(3) NOT NULL DEFAULT NOW(3),
  LogType VARCHAR(10) NULL,
  LogDescription LONGTEXT NULL
);
CREATE TABLE SYNC_ClientGuid (
  ClientID INT NOT NULL PRIMARY KEY,
  ClientGuid CHAR(36) NULL
);

-- Menu rows (clsMenu QRY_Menu, clsForms.BuildToolStrip): MenuAction "assembly;form;mdi[;customAction]" is run by clsForms.Show.
CREATE TABLE tblMenu (
  MenuID INT NOT NULL PRIMARY KEY,
  AppID INT NOT NULL,
  ParentID INT NULL,
  ResourceID VARCHAR(100) NULL,                  -- resource name of the caption (QRY_Menu: ResourceName)
  MenuTitle VARCHAR(200) NULL,                   -- caption when there is no resource (QRY_Menu: Description)
  IconName VARCHAR(100) NOT NULL DEFAULT '',      -- an Icons.resx image (top-level items)
  MenuAction VARCHAR(500) NULL,
  SeperatorBefore BOOLEAN NOT NULL DEFAULT 0,
  MenuOrder INT NOT NULL DEFAULT 0,
  AssessmentTypeID INT NULL
);
