-- 022 Supply Forecast: the tables its jobs read and write. Tables shared with the core or other parts are created
-- only if missing (IF NOT EXISTS), with the columns these jobs read added the same way.

-- How a stock code grows in a region, per drill (sowing) week 1-53 (frmSupplyConfig; the growth curve reads it).
CREATE TABLE IF NOT EXISTS PM_SupplySetup (
  SupplySetupID INT AUTO_INCREMENT PRIMARY KEY,
  RegionID INT NOT NULL,
  StockCodeID INT NOT NULL,
  DrillWeek INT NOT NULL,
  CropDuration INT NULL,          -- days from drilling to the start of the harvest
  HarvestDuration INT NULL,       -- days the harvest lasts
  PlantDensity DECIMAL(18,4) NULL,
  HarvestPer DECIMAL(9,4) NULL,   -- % of the crop harvested
  WastePer DECIMAL(9,4) NULL,     -- % of the harvest wasted
  UnitID INT NULL,                -- yield unit (APP_Unit UnitType 4)
  YieldPerUnit DECIMAL(18,4) NULL,
  DefaultYield DECIMAL(18,4) NULL, -- yield per hectare
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL,
  KEY IX_PM_SupplySetup (StockCodeID, RegionID, DrillWeek)
);

-- The harvest split of a setup row: the share (HarvestPer) cut from day DayFrom to day DayTo of the harvest.
CREATE TABLE IF NOT EXISTS PM_SupplySetupHarvest (
  SupplyHarvestID INT AUTO_INCREMENT PRIMARY KEY,
  SupplySetupID INT NOT NULL,
  DayFrom INT NULL,
  DayTo INT NULL,
  HarvestPer DECIMAL(9,4) NULL,
  RecordStatus INT NOT NULL DEFAULT 0,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL,
  KEY IX_PM_SupplySetupHarvest (SupplySetupID)
);

-- Harvest assessments of a CropWalker field cropping (frmHarvestAssessment): a new assessment of a cropping retires
-- (IsCurrent = 0) the one it replaces. YieldAmount is the total yield over the cropping's area.
CREATE TABLE IF NOT EXISTS PM_FieldHarvestAssessment (
  HarvestAssessmentID INT AUTO_INCREMENT PRIMARY KEY, PMFieldCroppingGUID CHAR(36), StockCodeID INT,
  IsCurrent BOOLEAN NOT NULL DEFAULT 1, RecordStatus INT NOT NULL DEFAULT 0);
ALTER TABLE PM_FieldHarvestAssessment
  ADD COLUMN IF NOT EXISTS AssessmentDate DATETIME(3) NULL,   -- harvest start
  ADD COLUMN IF NOT EXISTS EndDate DATETIME(3) NULL,          -- harvest finish
  ADD COLUMN IF NOT EXISTS GrowthStage VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS QAScore INT NULL,                  -- SystemFunctions.eQAScore
  ADD COLUMN IF NOT EXISTS TargetCut DECIMAL(9,4) NULL,       -- % of the cropping this harvest cuts
  ADD COLUMN IF NOT EXISTS UnitID INT NULL,                   -- yield unit (APP_Unit UnitType 6)
  ADD COLUMN IF NOT EXISTS YieldPerUnit DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS YieldAmount DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS AssessmentComments VARCHAR(1000) NULL,
  ADD COLUMN IF NOT EXISTS Autoforecast BOOLEAN NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- Per-user selection staging (rows keyed by UserID).
CREATE TABLE IF NOT EXISTS TEMP_Selected (UserID INT NOT NULL, SelectedID INT, SelectedText VARCHAR(255), KEY (UserID));
CREATE TABLE IF NOT EXISTS TEMP_SelectedNodes (UserID INT NOT NULL, SelectedID INT NOT NULL, KEY (UserID));
CREATE TABLE IF NOT EXISTS TEMP_WeekNos (UserID INT NOT NULL, WeekNo INT NOT NULL, Selected BOOLEAN NOT NULL DEFAULT 0,
  PRIMARY KEY (UserID, WeekNo));

-- Core tables (000_core owns them); the columns these jobs read.
ALTER TABLE APP_StockCodeMask ADD COLUMN IF NOT EXISTS UnitID INT NULL;  -- assessment unit of a mask
-- The CropWalker cropping's area (ha), row width (m) and seed rate (plants/ha) (CW_FieldCropping is 017's).
ALTER TABLE CW_FieldCropping ADD COLUMN IF NOT EXISTS Area DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS RowWidth DECIMAL(18,4) NULL, ADD COLUMN IF NOT EXISTS SeedRate DECIMAL(18,4) NULL;
