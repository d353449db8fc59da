-- T&T core tables (ProduceManager_Dist): users, sessions, permissions, menu, settings, captions, the master data
-- that 016's admin screens keep (customers, suppliers, locations, regions, machines, stock codes, prices, ...),
-- the lookups they read, CropWalker data behind the VW_CW_* views and 001 DataAnalyser's dictionary and saved
-- searches. Deleted rows keep RecordStatus 201; clsColumnList updates set Updated.

-- ---------- users, sessions, permissions ----------
CREATE TABLE PM_User (
  UserID INT AUTO_INCREMENT PRIMARY KEY,
  UserName VARCHAR(50) NULL,
  FullName VARCHAR(100) NULL,
  Password VARCHAR(500) NULL,            -- Encoder.EncryptW(encPassword, text), as frmLogin/frmUserAdmin read and write it
  WindowsUser VARCHAR(100) NULL,         -- frmLogin signs this Windows user in silently
  PIN VARCHAR(20) NULL,
  UserLevel INT NULL,                    -- APP_UserLevel; 1 = administrator, 1 and 3 have full rights
  LeftCompany BOOLEAN NOT NULL DEFAULT 0,
  EMail VARCHAR(200) NULL,
  Position VARCHAR(100) NULL,
  PMLocaleID INT NULL,                   -- APP_CountryLocales
  ParentUserID INT NULL,                 -- the user group (a PM_User row with IsUserGroup = 1) this user signs in as
  IsUserGroup BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL
);

-- One row per sign-in (LoginFunctions.SignIn); User Admin can set Terminate to end a session.
CREATE TABLE PM_UserLog (
  UserLogID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  WindowsUser VARCHAR(100) NULL,
  Workstation VARCHAR(100) NULL,
  AppName VARCHAR(100) NULL,
  AppVersion VARCHAR(50) NULL,
  LoggedIn DATETIME(3) NULL,
  LoggedOut DATETIME(3) NULL,
  Active BOOLEAN NOT NULL DEFAULT 0,
  Terminate BOOLEAN NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL,
  KEY IX_PM_UserLog_UserID (UserID)
);

-- PermissionType: 0 toolbar button, 1 menu item, 2 kiosk, 10 notification, 11-13 add/edit/delete on a menu screen,
-- 21-23 add/edit/delete on a kiosk; PermissionTitle is the button/menu/kiosk/notification ID.
CREATE TABLE PM_UserPermissions (
  UserPermissionID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  PermissionType INT NOT NULL,
  PermissionTitle INT NOT NULL,
  PermissionAllow BOOLEAN NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL,
  KEY IX_PM_UserPermissions_User (UserID, PermissionType)
);

CREATE TABLE APP_UserLevel (
  UserLevelID INT PRIMARY KEY,
  ResourceID VARCHAR(20) NOT NULL,       -- caption key (clsCaptions.ReadCaption)
  ListIndex INT NOT NULL DEFAULT 0
);

CREATE TABLE APP_UserGroupTypes (
  GroupTypeID INT AUTO_INCREMENT PRIMARY KEY,
  GroupName VARCHAR(100) NOT NULL
);

CREATE TABLE PM_UserGroup (
  UserGroupID INT AUTO_INCREMENT PRIMARY KEY,
  GroupTypeID INT NULL,
  GroupCode VARCHAR(50) NULL,
  GroupName VARCHAR(100) NULL,
  ManagerName VARCHAR(100) NULL,
  Manager INT NULL,                      -- PM_User.UserID
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

-- ---------- menu, kiosks, notifications, licence, options ----------
-- ModuleName holds the licensed module's name encrypted (PMModule decrypts it); MenuAction is "Asm;Form;MdiChild"
-- (Asm "" = Lanvalor.TT.Office.exe), "DataAnalyser", "DataAnalyserDictionary", "RunDMSClient" or "Exit".
CREATE TABLE APP_Menu (
  MenuID INT PRIMARY KEY,
  ParentID INT NULL,
  MenuIndex INT NOT NULL DEFAULT 0,
  ModuleName VARCHAR(500) NOT NULL,
  MenuAction VARCHAR(200) NULL,
  ResourceID VARCHAR(20) NOT NULL,
  Description VARCHAR(100) NOT NULL,
  ImageIndex INT NOT NULL DEFAULT 0,
  SeperatorBefore BOOLEAN NOT NULL DEFAULT 0,
  Hide BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE APP_Kiosk (
  KioskID INT PRIMARY KEY,
  KioskIndex INT NOT NULL DEFAULT 0,
  ModuleName VARCHAR(500) NOT NULL,      -- encrypted, as APP_Menu
  ResourceID VARCHAR(20) NOT NULL,
  Description VARCHAR(100) NULL
);

CREATE TABLE APP_NotificationTypes (
  NotificationTypeID INT PRIMARY KEY,
  ListIndex INT NOT NULL DEFAULT 0,
  ModuleName VARCHAR(500) NOT NULL,      -- encrypted, as APP_Menu
  NotificationName VARCHAR(100) NOT NULL,
  Description VARCHAR(500) NULL
);

-- E-mails queued by SystemFunctions.AddNotification for the sync service to send.
CREATE TABLE PM_Notifications (
  NotificationID INT AUTO_INCREMENT PRIMARY KEY,
  UserID INT NULL,
  EmailFrom VARCHAR(500) NULL,
  EmailTo LONGTEXT NULL,
  Subject VARCHAR(500) NULL,
  Body LONGTEXT NULL,
  Attachment VARCHAR(500) NULL,
  Created DATETIME(3) NULL,
  Sent BOOLEAN NOT NULL DEFAULT 0
);

-- Licence rows (all fields encrypted; ExpiryDate = days from 1899-12-30). No row is shipped: licence checks stay.
CREATE TABLE APP_Settings (
  LicenseID CHAR(36) NULL,
  ModuleName VARCHAR(500) NOT NULL,
  LicenseNumber VARCHAR(500) NULL,
  LicenseName VARCHAR(500) NULL,
  ExpiryDate VARCHAR(500) NULL,
  AppUsers VARCHAR(500) NULL,
  ImportUsers VARCHAR(500) NULL
);

-- clsConfig.GetSetting(eOptionID): the OptionValue of the row with that OptionID.
CREATE TABLE APP_Config (
  OptionID INT PRIMARY KEY,
  OptionName VARCHAR(100) NOT NULL,
  OptionValue VARCHAR(4000) NULL,
  Description VARCHAR(500) NULL
);

-- Upload/download rules per table for the sync service (clsTablePermission): Download only = read-only here.
CREATE TABLE APP_DataSyncControl (
  TableName VARCHAR(128) PRIMARY KEY,
  Upload BOOLEAN NOT NULL DEFAULT 1,
  Download BOOLEAN NOT NULL DEFAULT 1
);

-- ---------- captions, locales, errors, per-user scratch ----------
-- CaptionType 1 database captions, 2 resource captions, 3 form controls (ModuleName/FormName/ControlName).
CREATE TABLE PM_UserCaptions (
  UserCaptionID INT AUTO_INCREMENT PRIMARY KEY,
  CaptionType INT NOT NULL DEFAULT 2,
  ResourceID VARCHAR(200) NULL,
  UserCaption VARCHAR(500) NULL,
  LCID INT NULL,
  ModuleName VARCHAR(100) NULL,
  FormName VARCHAR(100) NULL,
  ControlName VARCHAR(300) NULL,
  ControlVisible BOOLEAN NULL,
  ControlEnabled BOOLEAN NULL,
  Mandatory BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE APP_CountryLocales (
  PMLocaleID INT PRIMARY KEY,
  LCID INT NOT NULL,
  StringCode VARCHAR(20) NOT NULL,       -- culture name for SetCurrentCulture, e.g. en-GB
  Description VARCHAR(100) NOT NULL
);

CREATE TABLE PM_ErrorLog (
  ErrorLogID INT AUTO_INCREMENT PRIMARY KEY,
  ErrorSource VARCHAR(500) NULL,
  ErrorDescription LONGTEXT NULL,
  StackTrace LONGTEXT NULL,
  AppName VARCHAR(100) NULL,
  AppVersion VARCHAR(50) NULL,
  Workstation VARCHAR(100) NULL,
  LoggedUserID INT NULL,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3)
);

CREATE TABLE TEMP_WeekNos (
  UserID INT NOT NULL,
  WeekNo INT NOT NULL,
  Selected BOOLEAN NOT NULL DEFAULT 0,
  PRIMARY KEY (UserID, WeekNo)
);

CREATE TABLE TEMP_SelectedNodes (
  UserID INT NOT NULL,
  SelectedID INT NOT NULL,
  KEY IX_TEMP_SelectedNodes (UserID)
);

-- ---------- lookups ----------
CREATE TABLE APP_Country (
  CountryID INT AUTO_INCREMENT PRIMARY KEY,
  Country VARCHAR(100) NOT NULL,
  CountryCode VARCHAR(10) NULL
);

CREATE TABLE APP_Currency (
  CurrencyID INT AUTO_INCREMENT PRIMARY KEY,
  CurrencyCode VARCHAR(10) NOT NULL,
  Currency VARCHAR(100) NOT NULL,
  CurrencySymbol VARCHAR(10) NULL
);

CREATE TABLE APP_TransferMethod (
  TransferMethodID INT AUTO_INCREMENT PRIMARY KEY,
  TransferMethod VARCHAR(100) NOT NULL,
  ResourceID VARCHAR(20) NOT NULL,       -- caption key (TM_nn)
  ListIndex INT NOT NULL DEFAULT 0
);

CREATE TABLE APP_SupplierType (
  SupplierTypeID INT AUTO_INCREMENT PRIMARY KEY,
  SupplierType VARCHAR(100) NOT NULL,
  ResourceID VARCHAR(20) NOT NULL,       -- caption key (SUT_nn)
  ListIndex INT NOT NULL DEFAULT 0
);

-- UnitType: 3 crop units, 5 pack units, 7 variety units (frmStockCodeAdmin).
CREATE TABLE APP_Unit (
  UnitID INT AUTO_INCREMENT PRIMARY KEY,
  UnitName VARCHAR(50) NOT NULL,
  UnitType INT NOT NULL DEFAULT 0,
  ConversionFactor DECIMAL(18,6) NULL
);

CREATE TABLE APP_QAStatus (
  QAStatusID INT PRIMARY KEY,
  QAStatus VARCHAR(50) NOT NULL
);

CREATE TABLE APP_StockCodeMask (
  StockCodeMaskID INT AUTO_INCREMENT PRIMARY KEY,
  MaskName VARCHAR(100) NOT NULL,
  MaskType INT NOT NULL DEFAULT 1
);

CREATE TABLE APP_MachineType (
  MachineTypeID INT AUTO_INCREMENT PRIMARY KEY,
  MachineTypeDescription VARCHAR(100) NOT NULL
);

CREATE TABLE APP_CertificateStatus (
  StatusID INT PRIMARY KEY,
  StatusName VARCHAR(50) NOT NULL
);

CREATE TABLE APP_StockType (
  StockTypeID INT PRIMARY KEY,
  StockType VARCHAR(50) NOT NULL
);

-- ---------- master data ----------
CREATE TABLE PM_Customer (
  CustomerID INT AUTO_INCREMENT PRIMARY KEY,
  CustomerCode VARCHAR(50) NULL,
  CustomerName VARCHAR(100) NULL,
  ParentCustomerID INT NULL,             -- head customer of a depot
  CustomerLevel INT NULL,
  CustomerGroup VARCHAR(100) NULL,
  Address1 VARCHAR(100) NULL, Address2 VARCHAR(100) NULL, Address3 VARCHAR(100) NULL, Address4 VARCHAR(100) NULL,
  Postcode VARCHAR(20) NULL,
  CountryID INT NULL,
  EMail VARCHAR(200) NULL,
  TransitDays INT NULL,
  DispatchTime VARCHAR(20) NULL,
  CurrencyID INT NULL,
  DefaultVAT DECIMAL(9,4) NULL,
  CustomerLabelText VARCHAR(200) NULL,
  SupplierCode VARCHAR(50) NULL,         -- our code in the customer's books
  DoNotInvoice BOOLEAN NULL DEFAULT 0,
  InvoiceCategory VARCHAR(50) NULL,
  DelAddress1 VARCHAR(100) NULL, DelAddress2 VARCHAR(100) NULL, DelAddress3 VARCHAR(100) NULL, DelAddress4 VARCHAR(100) NULL,
  DelPostcode VARCHAR(20) NULL,
  DelCountryID INT NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_Region (
  RegionID INT AUTO_INCREMENT PRIMARY KEY,
  RegionName VARCHAR(100) NULL,
  ParentRegionID INT NULL,
  RegionLevel INT NULL,
  CountryID INT NULL,
  HarvestLeadTime INT NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_Supplier (
  SupplierID INT AUTO_INCREMENT PRIMARY KEY,
  SupplierCode VARCHAR(50) NULL,
  SupplierName VARCHAR(100) NULL,
  ParentSupplierID INT NULL,
  SupplierLevel INT NULL,
  Address1 VARCHAR(100) NULL, Address2 VARCHAR(100) NULL, Address3 VARCHAR(100) NULL, Address4 VARCHAR(100) NULL,
  Postcode VARCHAR(20) NULL,
  RegionID INT NULL,
  CountryID INT NULL,
  EMail VARCHAR(200) NULL,
  Telephone VARCHAR(50) NULL,
  Fax VARCHAR(50) NULL,
  ERPCode VARCHAR(50) NULL,
  SupplierTypeID INT NULL,
  CurrencyID INT NULL,
  PMFarmID INT NULL,                     -- CropWalker farm (VW_CW_FarmInfo)
  TransferMethod INT NULL,               -- APP_TransferMethod
  DefaultRequiredTime VARCHAR(20) NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_Location (
  LocationID INT AUTO_INCREMENT PRIMARY KEY,
  LocationName VARCHAR(100) NULL,
  ParentLocationID INT NULL,
  LocationLevel INT NULL,
  LocationCode VARCHAR(50) NULL,
  Address1 VARCHAR(100) NULL, Address2 VARCHAR(100) NULL, Address3 VARCHAR(100) NULL, Address4 VARCHAR(100) NULL,
  Postcode VARCHAR(20) NULL,
  CountryID INT NULL,
  IntakeLocation BOOLEAN NOT NULL DEFAULT 0,
  StockLocation BOOLEAN NOT NULL DEFAULT 0,
  ProductionLine BOOLEAN NOT NULL DEFAULT 0,
  BatchProduction BOOLEAN NOT NULL DEFAULT 0,
  AirportLocation BOOLEAN NOT NULL DEFAULT 0,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_Machine (
  MachineID INT AUTO_INCREMENT PRIMARY KEY,
  MachineDescription VARCHAR(100) NULL,
  MachineTypeID INT NULL,
  MachineReg VARCHAR(50) NULL,
  Capacity DECIMAL(18,4) NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_FieldHarvestReason (
  FieldHarvestReasonID INT AUTO_INCREMENT PRIMARY KEY,
  HarvestReason VARCHAR(100) NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_Certificate (
  CertificateID INT AUTO_INCREMENT PRIMARY KEY,
  CertificateName VARCHAR(100) NULL,
  DefaultDays INT NULL,                  -- a new supplier certificate's EndDate = StartDate + DefaultDays
  RequiredByIntake BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_SupplierCertificate (
  SupplierCertificateID INT AUTO_INCREMENT PRIMARY KEY,
  SupplierID INT NULL,
  CertificateID INT NULL,
  CertificationNo VARCHAR(100) NULL,
  StartDate DATETIME(3) NULL,
  EndDate DATETIME(3) NULL,
  CropCode INT NULL,
  StatusID INT NULL,
  Notes LONGTEXT NULL,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_Employee (
  EmployeeID INT AUTO_INCREMENT PRIMARY KEY,
  EmployeeName VARCHAR(100) NULL,
  Position VARCHAR(100) NULL,
  Driver BOOLEAN NOT NULL DEFAULT 0,
  HarvestTeam BOOLEAN NOT NULL DEFAULT 0,
  ProductionTeam BOOLEAN NOT NULL DEFAULT 0,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

-- StockTypeID (APP_StockType): 1 raw material, 2 pack of a raw material (parent = type 1), 3 finished product,
-- 4 variety (parent = type 1), 10-12 packaging, 99 non-stock.
CREATE TABLE PM_StockCode (
  StockCodeID INT AUTO_INCREMENT PRIMARY KEY,
  StockTypeID INT NULL,
  ParentStockCodeID INT NULL,
  StockCode VARCHAR(50) NULL,
  Description VARCHAR(200) NULL,
  StockCodeGroup VARCHAR(100) NULL,
  StockCodeSubGroup VARCHAR(100) NULL,
  StockCodeArea VARCHAR(100) NULL,
  CustomerID INT NULL,
  Organic BOOLEAN NOT NULL DEFAULT 0,
  DefaultUnitID INT NULL,
  DefaultUseBy INT NULL,
  DefaultWeight DECIMAL(18,4) NULL,
  DefaultGrossWeight DECIMAL(18,4) NULL,
  DefaultCount INT NULL,
  IntakeDefault BOOLEAN NOT NULL DEFAULT 0,
  Transplanted BOOLEAN NOT NULL DEFAULT 0,
  Perennial BOOLEAN NOT NULL DEFAULT 0,
  QAStatusID INT NULL DEFAULT 1,
  AssessmentMask INT NULL,               -- APP_StockCodeMask
  UnitStockCodeID INT NULL,
  QuantityPerUnit DECIMAL(18,4) NULL,
  PalletQuantity DECIMAL(18,4) NULL,
  Packout DECIMAL(18,4) NULL,
  PackTime DECIMAL(18,4) NULL,
  StockBufferLevel DECIMAL(18,4) NULL,
  IsPalletised BOOLEAN NOT NULL DEFAULT 0,
  NonStock BOOLEAN NOT NULL DEFAULT 0,
  ERPCode VARCHAR(50) NULL,
  ShowInProcurement BOOLEAN NOT NULL DEFAULT 1,
  ShowInProduction BOOLEAN NOT NULL DEFAULT 1,
  ShowInSales BOOLEAN NOT NULL DEFAULT 1,
  CWVarietyID INT NULL,                  -- the CropWalker variety a type 4 code was made from (QRY_SyncCWVarieties)
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL
);

-- The CropWalker crops and varieties a raw-material stock code stands for.
CREATE TABLE PM_StockCodeCrops (
  StockCodeCropID INT AUTO_INCREMENT PRIMARY KEY,
  StockCodeID INT NULL,
  CropCode INT NULL,
  VarietyID INT NULL,
  DefaultCrop BOOLEAN NOT NULL DEFAULT 0,
  QAGreenGuidance VARCHAR(500) NULL,
  QAAmberGuidance VARCHAR(500) NULL,
  QARedGuidance VARCHAR(500) NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

-- The components (StockCodeID) a finished product (ParentStockCodeID) is made from.
CREATE TABLE PM_StockCodeMix (
  ProductMixID INT AUTO_INCREMENT PRIMARY KEY,
  ParentStockCodeID INT NULL,
  StockCodeID INT NULL,
  PercentMix DECIMAL(18,4) NULL,
  TotalPacksPerProduct DECIMAL(18,4) NULL,
  TotalProductPerPack DECIMAL(18,4) NULL,
  Required BOOLEAN NOT NULL DEFAULT 0,
  YieldStockCode BOOLEAN NOT NULL DEFAULT 0,
  Hide BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_CustomerPrice (
  CustomerPriceID INT AUTO_INCREMENT PRIMARY KEY,
  CustomerID INT NULL,
  StockCodeID INT NULL,
  DateFrom DATETIME(3) NULL,
  DateTo DATETIME(3) NULL,
  UnitCost DECIMAL(19,4) NULL,
  CurrencyID INT NULL,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_SupplierPrice (
  SupplierPriceID INT AUTO_INCREMENT PRIMARY KEY,
  SupplierID INT NULL,
  StockCodeID INT NULL,
  DateFrom DATETIME(3) NULL,
  DateTo DATETIME(3) NULL,
  UnitCost DECIMAL(19,4) NULL,
  CurrencyID INT NULL,
  CostFactor DECIMAL(18,4) NULL,
  NumRows INT NULL,
  SeedsPerM DECIMAL(18,4) NULL,
  RecordStatus INT NOT NULL DEFAULT 0,
  Updated DATETIME(3) NULL
);

-- ---------- CropWalker (DMS) data that the VW_CW_* views show ----------
CREATE TABLE CW_Crop (
  CropCode INT PRIMARY KEY,
  Crop VARCHAR(100) NOT NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE CW_Variety (
  VarietyID INT AUTO_INCREMENT PRIMARY KEY,
  CropCode INT NOT NULL,
  Variety VARCHAR(100) NOT NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE CW_Farmer (
  PMFarmerID INT AUTO_INCREMENT PRIMARY KEY,
  FarmerName VARCHAR(100) NOT NULL,
  FarmerCode VARCHAR(20) NULL
);

CREATE TABLE CW_Farm (
  PMFarmID INT AUTO_INCREMENT PRIMARY KEY,
  PMFarmerID INT NOT NULL,
  FarmName VARCHAR(100) NOT NULL,
  RegionID INT NULL
);

-- ---------- 001 DataAnalyser ----------
-- FunctionName names the source a search reads: "FROM <FunctionName>(<UserID>) Search".
CREATE TABLE APP_DictionarySource (
  DictionarySourceID INT PRIMARY KEY,
  CaptionName VARCHAR(100) NOT NULL,
  FunctionName VARCHAR(128) NOT NULL,
  PositionInList INT NOT NULL DEFAULT 0
);

-- DataType: 1 yes/no, 3 whole number, 5 decimal, 6 money, 8 date, 10 text (001 ClassGlobals).
CREATE TABLE APP_DictionaryItems (
  DictionaryItemID INT AUTO_INCREMENT PRIMARY KEY,
  SourceID INT NOT NULL,
  FieldName VARCHAR(128) NOT NULL,
  DataType INT NOT NULL DEFAULT 10,
  DropDownType INT NULL,
  DropDownSQL VARCHAR(2000) NULL,
  `Show` BOOLEAN NOT NULL DEFAULT 1,    -- SHOW is reserved in MariaDB: inline SQL naming it bare needs the stand-in to quote it
  Major BOOLEAN NOT NULL DEFAULT 0,
  PositionInList INT NOT NULL DEFAULT 0
);

CREATE TABLE PM_SavedSearch (
  SearchID INT AUTO_INCREMENT PRIMARY KEY,
  SearchName VARCHAR(200) NOT NULL,
  DictionarySourceID INT NOT NULL,
  UserID INT NOT NULL,
  GlobalSearch BOOLEAN NOT NULL DEFAULT 0,
  ChartCaption VARCHAR(200) NULL,
  ChartValues VARCHAR(200) NULL,
  ChartType INT NULL,
  Updated DATETIME(3) NULL
);

CREATE TABLE PM_SavedSearchItems (
  SearchItemID INT AUTO_INCREMENT PRIMARY KEY,
  SearchID INT NOT NULL,
  DataField VARCHAR(128) NOT NULL,
  Selected BOOLEAN NOT NULL DEFAULT 0,
  Criteria VARCHAR(50) NULL,
  Equals VARCHAR(2000) NULL,
  Summary VARCHAR(50) NULL,
  SortType VARCHAR(50) NULL,
  SortOrder INT NULL
);
