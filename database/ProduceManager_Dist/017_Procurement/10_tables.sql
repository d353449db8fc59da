-- 017 Procurement: tables the harvest allocation, field stock-code allocation, consignment v intake, consignment
-- print and find-drilling jobs use. Tables shared with the core or other parts are created only if missing
-- (IF NOT EXISTS), with the columns these jobs read added the same way.

-- CropWalker DMS: the farm devices' users, read across databases as DMSData.dbo.PM_Users (LastUpdate = last sync).
CREATE DATABASE IF NOT EXISTS DMSData CHARACTER SET utf8mb4 COLLATE utf8mb4_uca1400_as_ci;
CREATE TABLE IF NOT EXISTS DMSData.PM_Users (
  UserID INT NOT NULL PRIMARY KEY, UserName VARCHAR(100), LastUpdate DATETIME(3));

-- CropWalker data (000_core holds CW_Crop, CW_Farmer, CW_Farm): the farmer's DMS user, the fields and their
-- croppings (drillings) that the VW_CW_Field / VW_CW_FieldCropping views show.
CREATE TABLE IF NOT EXISTS CW_Farmer (
  PMFarmerID INT AUTO_INCREMENT PRIMARY KEY, FarmerName VARCHAR(100) NOT NULL, FarmerCode VARCHAR(20) NULL);
ALTER TABLE CW_Farmer ADD COLUMN IF NOT EXISTS UserID INT NULL;
CREATE TABLE IF NOT EXISTS CW_Field (
  PMFieldID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, PMFieldGUID CHAR(36) NULL, PMFarmerID INT NOT NULL,
  PMFarmID INT NULL, FieldName VARCHAR(100) NOT NULL, UCN INT NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS CW_FieldCropping (
  PMFieldCroppingID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, PMFieldCroppingGUID CHAR(36) NOT NULL, PMFieldID INT NOT NULL,
  CropCode INT NULL, Variety VARCHAR(100) NULL, Split VARCHAR(20) NULL, CropBlock VARCHAR(20) NULL,
  DrillDate DATETIME(3) NULL, HarvestDate DATETIME(3) NULL, EHD DATETIME(3) NULL, ProposedEHD DATETIME(3) NULL,
  Unconfirmed BOOLEAN NULL DEFAULT 0, KEY (PMFieldCroppingGUID));

-- Core tables (000_core owns them; created here only when missing, with the columns these jobs read).
CREATE TABLE IF NOT EXISTS PM_Supplier (
  SupplierID INT AUTO_INCREMENT PRIMARY KEY, SupplierName VARCHAR(100) NULL, SupplierTypeID INT NULL, PMFarmID INT NULL,
  RecordStatus INT NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS APP_Unit (UnitID INT AUTO_INCREMENT PRIMARY KEY, UnitName VARCHAR(50) NOT NULL);
CREATE TABLE IF NOT EXISTS PM_StockCode (
  StockCodeID INT AUTO_INCREMENT PRIMARY KEY, StockTypeID INT NULL, StockCode VARCHAR(50) NULL, Description VARCHAR(200) NULL,
  DefaultUnitID INT NULL, DefaultCount INT NULL, QuantityPerUnit DECIMAL(18,4) NULL, PalletQuantity DECIMAL(18,4) NULL,
  Hide BOOLEAN NOT NULL DEFAULT 0, RecordStatus INT NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS PM_StockCodeCrops (
  StockCodeCropID INT AUTO_INCREMENT PRIMARY KEY, StockCodeID INT NULL, CropCode INT NULL,
  RecordStatus INT NOT NULL DEFAULT 0, Updated DATETIME(3) NULL);
CREATE TABLE IF NOT EXISTS PM_UserGroup (
  UserGroupID INT AUTO_INCREMENT PRIMARY KEY, GroupTypeID INT NULL, GroupName VARCHAR(100) NULL,
  RecordStatus INT NOT NULL DEFAULT 0);
-- Per-user selection staging (rows keyed by UserID), as 014 and 021 define it.
CREATE TABLE IF NOT EXISTS TEMP_Selected (UserID INT NOT NULL, SelectedID INT, SelectedText VARCHAR(255), KEY (UserID));
-- Harvest assessments (022 Supply Forecast writes them; the current one per field cropping carries its stock code
-- and, in YieldAmount, the quantity assessed over the cropping).
CREATE TABLE IF NOT EXISTS PM_FieldHarvestAssessment (
  HarvestAssessmentID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, PMFieldCroppingGUID CHAR(36) NULL, StockCodeID INT NULL,
  IsCurrent BOOLEAN NOT NULL DEFAULT 1, RecordStatus INT NOT NULL DEFAULT 0);
ALTER TABLE PM_FieldHarvestAssessment ADD COLUMN IF NOT EXISTS YieldAmount DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS QAScore INT NULL,
  ADD COLUMN IF NOT EXISTS AssessmentDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;
-- Goods intake (021 defines the rest): what was received against a consignment line and which allocation item
-- it was cut for; ItemCount is the quantity received.
CREATE TABLE IF NOT EXISTS PM_GoodsIntake (GoodsIntakeID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_GoodsIntake ADD COLUMN IF NOT EXISTS SupplierID INT NULL,
  ADD COLUMN IF NOT EXISTS ConsignmentItemID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS ItemCount DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS DateArrived DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS HarvestAllocationItemID INT NULL;
-- Trace date codes (008 lists them; APP_FillTraceDateCodes fills them).
CREATE TABLE IF NOT EXISTS PM_TraceDateCodes (
  DateCodeID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, TraceCode VARCHAR(10), TraceDate DATETIME(3),
  RecordStatus INT NOT NULL DEFAULT 0);

-- Procurement's own tables.
CREATE TABLE IF NOT EXISTS PM_Consignment (
  ConsignmentID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, ConsignmentNo VARCHAR(20), SupplierID INT,
  OrderDate DATETIME(3), OrderStatus INT NOT NULL DEFAULT 1, DeliveryName VARCHAR(100), Comments VARCHAR(500),
  UserID INT, RecordStatus INT NOT NULL DEFAULT 1, Updated DATETIME(3));
CREATE TABLE IF NOT EXISTS PM_ConsignmentItems (
  ConsignmentItemID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, ConsignmentID INT NOT NULL, StockCodeID INT,
  UnitStockCodeID INT NULL, Quantity DECIMAL(18,2), UnitQuantity DECIMAL(18,2) NULL, QuantityAccepted DECIMAL(18,2) NULL,
  DateRequired DATETIME(3), UserID INT, RecordStatus INT NOT NULL DEFAULT 1, Updated DATETIME(3), KEY (ConsignmentID));
-- Barcode labels for consignment lines (021 clsBarcode looks the line up by Barcode).
CREATE TABLE IF NOT EXISTS PM_ConsignmentItemLabels (
  ConsignmentItemLabelID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, ConsignmentItemID INT NOT NULL,
  Barcode VARCHAR(30) NOT NULL, UserID INT, Created DATETIME(3), RecordStatus INT NOT NULL DEFAULT 1, KEY (Barcode));
-- One allocation per consignment line and harvest crew (UserGroupID), with its harvest date and priority.
CREATE TABLE IF NOT EXISTS PM_HarvestAllocation (
  HarvestAllocationID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, AllocationNo INT, ConsignmentItemID INT NOT NULL,
  UserGroupID INT, HarvestDate DATETIME(3), Priority INT, Comments VARCHAR(500), UserID INT, MachineName VARCHAR(100),
  RecordStatus INT NOT NULL DEFAULT 1, Updated DATETIME(3), KEY (ConsignmentItemID));
-- The field croppings an allocation harvests from; RecordStatus 201 closes an item.
CREATE TABLE IF NOT EXISTS PM_HarvestAllocationItems (
  HarvestAllocationItemID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, HarvestAllocationID INT NOT NULL,
  PMFieldCroppingGUID CHAR(36), Quantity DECIMAL(18,2) NULL, TotalUnits INT NULL, TotalPallets INT NULL,
  PalletLabels INT NULL, HarvestOrder INT NULL, CutNumber INT NULL, Comments VARCHAR(500), UserID INT,
  MachineName VARCHAR(100), RecordStatus INT NOT NULL DEFAULT 20, Updated DATETIME(3), KEY (HarvestAllocationID));
-- Pallet barcode labels of allocation items (QRY_GenerateHarvestBarcodes; 021 clsBarcode reads them).
CREATE TABLE IF NOT EXISTS PM_HarvestAllocationLabels (
  HarvestAllocationLabelID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, HarvestAllocationItemID INT NOT NULL,
  LabelNo INT, Barcode VARCHAR(30) NOT NULL, UserID INT, Created DATETIME(3), RecordStatus INT NOT NULL DEFAULT 1,
  KEY (HarvestAllocationItemID), KEY (Barcode));

-- User-defined report layouts (013 clsReports reads them before every print; the core table, created here only
-- when missing, so the print screens find it).
CREATE TABLE IF NOT EXISTS APP_CustomReports (
  ReportID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, ModuleName VARCHAR(100) NOT NULL, XMLFileName VARCHAR(100) NOT NULL,
  ReportName VARCHAR(100) NOT NULL, Description VARCHAR(200) NULL, ReportXML LONGTEXT NULL,
  CustomSize BOOLEAN NOT NULL DEFAULT 0, CustomHeight INT NULL, CustomWidth INT NULL, RotateTransform DECIMAL(18,4) NULL,
  TranslateTransformX INT NULL, TranslateTransformY INT NULL, MarginTop INT NULL, MarginLeft INT NULL,
  MarginRight INT NULL, MarginBottom INT NULL);
