-- 014 Demand Forecast: the tables its jobs read and write. Tables shared with the core or other parts are created
-- only if missing (IF NOT EXISTS), with the columns these jobs read added the same way.

-- Customer demand per stock code and required date (frmCustomerAvailabilityWeek writes one row per customer,
-- stock code and week; the forecast views and the growth curves read them).
CREATE TABLE IF NOT EXISTS PM_DemandForecast (
  DemandForecastID INT AUTO_INCREMENT PRIMARY KEY,
  CustomerID INT NOT NULL,
  StockCodeID INT NOT NULL,
  Quantity DECIMAL(18,4) NULL,
  UnitQuantity DECIMAL(18,4) NULL,
  DateRequired DATETIME(3) NOT NULL,
  CustomerDateRequired DATETIME(3) NULL,
  RecordStatus INT NOT NULL DEFAULT 0,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL,
  KEY IX_PM_DemandForecast (CustomerID, StockCodeID, DateRequired)
);

-- How a stock code grows in a region, per harvest week (frmDemandConfig).
CREATE TABLE IF NOT EXISTS PM_DemandSetup (
  DemandSetupID INT AUTO_INCREMENT PRIMARY KEY,
  RegionID INT NOT NULL,
  StockCodeID INT NOT NULL,
  HarvestWeek INT NOT NULL,
  CropDuration INT NULL,          -- days from drilling (sowing) to harvest
  PlantDuration INT NULL,         -- planted crops: days from sowing to planting out
  HarvestDuration INT NULL,       -- days the harvest of one drilling lasts
  HarvestPer DECIMAL(9,4) NULL,   -- % of the crop harvested
  WastePer DECIMAL(9,4) NULL,     -- % of the harvest wasted
  PlantLossPer DECIMAL(9,4) NULL, -- % of plants lost after planting
  CountPerTray INT NULL,
  DrillWidth DECIMAL(18,4) NULL,
  BedWidth DECIMAL(18,4) NULL,
  PlantDensity DECIMAL(18,4) NULL, -- plants per hectare
  UnitID INT NULL,                -- yield unit (APP_Unit UnitType 4)
  YieldPerUnit DECIMAL(18,4) NULL,
  DefaultYield DECIMAL(18,4) NULL, -- yield per hectare
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL,
  KEY IX_PM_DemandSetup (StockCodeID, RegionID, HarvestWeek)
);

-- Demand allocated to a CropWalker field (frmFieldAllocation). The name is the code's.
CREATE TABLE IF NOT EXISTS PM_DemandAllocatonField (
  DemandFieldID INT AUTO_INCREMENT PRIMARY KEY,
  PMFieldGUID CHAR(36) NOT NULL,
  StockCodeID INT NOT NULL,
  VarietyID INT NULL,
  TotalArea DECIMAL(18,4) NULL,
  TotalPlants DECIMAL(18,4) NULL,
  PlantDate DATETIME(3) NULL,
  DrillDate DATETIME(3) NULL,
  HarvestDate DATETIME(3) NULL,
  RecordStatus INT NOT NULL DEFAULT 0,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL
);

-- Requests to rerun MRP for a stock code, made by UP_DemandForecastChange when demand within the next six months
-- changes; Processed is set by whatever runs MRP.
CREATE TABLE IF NOT EXISTS PM_MRPRequests (
  MRPRequestID INT AUTO_INCREMENT PRIMARY KEY,
  StockCodeID INT NOT NULL,
  DateFrom DATETIME(3) NOT NULL,
  UserID INT NULL,
  Requested DATETIME(3) NOT NULL DEFAULT CURRENT_TIMESTAMP(3),
  Processed DATETIME(3) NULL
);

-- Per-user staging (rows keyed by UserID).
CREATE TABLE IF NOT EXISTS TEMP_Selected (UserID INT NOT NULL, SelectedID INT, SelectedText VARCHAR(255), KEY (UserID));
CREATE TABLE IF NOT EXISTS TEMP_SelectedNodes (UserID INT NOT NULL, SelectedID INT NOT NULL, KEY (UserID));
CREATE TABLE IF NOT EXISTS TEMP_WeekNos (UserID INT NOT NULL, WeekNo INT NOT NULL, Selected BOOLEAN NOT NULL DEFAULT 0,
  PRIMARY KEY (UserID, WeekNo));

-- The growth curve of the chosen stock code and region: one row per harvest week of the period (APP_TEMP_DemandGC).
CREATE TABLE IF NOT EXISTS TEMP_DemandGC (
  UserID INT NOT NULL,
  StockCodeID INT NULL,
  RegionID INT NULL,
  PlantDate DATETIME(3) NULL,
  DrillDate DATETIME(3) NULL,
  DrillWeek INT NULL,
  DaysToHarvest INT NULL,
  HarvestDate DATETIME(3) NULL,
  HarvestWeek INT NULL,
  HarvestPer DECIMAL(9,4) NULL,
  YieldPerUnit DECIMAL(18,4) NULL,
  UnitID INT NULL,
  WastePer DECIMAL(9,4) NULL,
  DefaultYield DECIMAL(18,4) NULL,
  HarvestDuration INT NULL,
  KEY (UserID)
);

-- What a supplier must drill or plant to meet the demand of the chosen stock codes (APP_TEMP_SupplierDemandGC).
CREATE TABLE IF NOT EXISTS TEMP_SupplierDemandGC (
  UserID INT NOT NULL,
  SupplierID INT NOT NULL,
  StockCodeID INT NOT NULL,
  RegionID INT NULL,
  PlantDate DATETIME(3) NULL,
  PlantWeek INT NULL,
  DrillDate DATETIME(3) NULL,
  DrillWeek INT NULL,
  DaysToHarvest INT NULL,
  HarvestDate DATETIME(3) NULL,
  HarvestWeek INT NULL,
  QuantityReq DECIMAL(18,4) NULL,
  AreaReq DECIMAL(18,6) NULL,     -- hectares
  MetresReq DECIMAL(18,4) NULL,   -- metres of drill or bed
  PlantsReq DECIMAL(18,4) NULL,
  TraysReq DECIMAL(18,4) NULL,
  KEY (UserID)
);

-- Core tables (000_core owns them); the columns these jobs read.
CREATE TABLE IF NOT EXISTS APP_Unit (UnitID INT NOT NULL PRIMARY KEY, UnitName VARCHAR(50));
ALTER TABLE APP_Unit ADD COLUMN IF NOT EXISTS UnitType INT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS PM_Region (RegionID INT AUTO_INCREMENT PRIMARY KEY, RegionName VARCHAR(100));
ALTER TABLE PM_Region ADD COLUMN IF NOT EXISTS ParentRegionID INT NULL, ADD COLUMN IF NOT EXISTS RegionLevel INT NULL,
  ADD COLUMN IF NOT EXISTS CountryID INT NULL, ADD COLUMN IF NOT EXISTS HarvestLeadTime INT NULL,
  ADD COLUMN IF NOT EXISTS Hide BOOLEAN NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS PM_Supplier (SupplierID INT AUTO_INCREMENT PRIMARY KEY, SupplierName VARCHAR(100));
ALTER TABLE PM_Supplier ADD COLUMN IF NOT EXISTS RegionID INT NULL, ADD COLUMN IF NOT EXISTS SupplierTypeID INT NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS PM_Customer (CustomerID INT AUTO_INCREMENT PRIMARY KEY, CustomerName VARCHAR(100));
ALTER TABLE PM_Customer ADD COLUMN IF NOT EXISTS ParentCustomerID INT NULL,
  ADD COLUMN IF NOT EXISTS Hide BOOLEAN NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS PM_StockCode (StockCodeID INT AUTO_INCREMENT PRIMARY KEY, StockCode VARCHAR(50),
  Description VARCHAR(200));
ALTER TABLE PM_StockCode ADD COLUMN IF NOT EXISTS StockTypeID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeGroup VARCHAR(100) NULL, ADD COLUMN IF NOT EXISTS CustomerID INT NULL,
  ADD COLUMN IF NOT EXISTS DefaultUnitID INT NULL, ADD COLUMN IF NOT EXISTS QuantityPerUnit DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS Transplanted BOOLEAN NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS CWVarietyID INT NULL,
  ADD COLUMN IF NOT EXISTS Hide BOOLEAN NOT NULL DEFAULT 0, ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0;

-- CropWalker fields and croppings (the shapes 000_core / 017 give them), with the areas the field allocation
-- weighs: a field's area and the area each cropping takes (hectares).
CREATE TABLE IF NOT EXISTS CW_Field (
  PMFieldID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, PMFieldGUID CHAR(36) NULL, PMFarmerID INT NOT NULL,
  PMFarmID INT NULL, FieldName VARCHAR(100) NOT NULL, UCN INT NOT NULL DEFAULT 0);
ALTER TABLE CW_Field ADD COLUMN IF NOT EXISTS FieldArea DECIMAL(18,4) NULL;
CREATE TABLE IF NOT EXISTS CW_FieldCropping (
  PMFieldCroppingID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, PMFieldCroppingGUID CHAR(36) NOT NULL, PMFieldID INT NOT NULL,
  CropCode INT NULL, Variety VARCHAR(100) NULL, Split VARCHAR(20) NULL, CropBlock VARCHAR(20) NULL,
  DrillDate DATETIME(3) NULL, HarvestDate DATETIME(3) NULL, EHD DATETIME(3) NULL, ProposedEHD DATETIME(3) NULL,
  Unconfirmed BOOLEAN NULL DEFAULT 0, KEY (PMFieldCroppingGUID));
ALTER TABLE CW_FieldCropping ADD COLUMN IF NOT EXISTS Area DECIMAL(18,4) NULL;
