-- 008 Trace tables. TEMP_Trace is the per-user trace set the APP_StockBatchIntake_Trace* procedures (and
-- QRY_Trace_PackCode) build from the user's TEMP_Selected rows, and the QRY_Trace_* tab procedures read: Kind 'B'
-- stock batches, 'I' goods intakes, 'C' consignment items, 'F' CropWalker field croppings; Direction 0 for what was
-- chosen, -1 for what it came from, 1 for what it went into. A barcode trace keeps its set under UserID = -StockBatchID.
CREATE TABLE IF NOT EXISTS TEMP_Trace (
  UserID INT NOT NULL,
  Kind CHAR(1) NOT NULL,
  ID INT NOT NULL,
  Direction INT NOT NULL DEFAULT 0,
  KEY IX_TEMP_Trace (UserID, Kind, ID)
);

-- CropWalker field history: the applications (sprays, fertiliser, ...) made to a field cropping.
CREATE TABLE IF NOT EXISTS CW_FieldApplication (
  ApplicationID INT AUTO_INCREMENT PRIMARY KEY,
  PMFieldCroppingID INT NOT NULL,
  ApplicationDate DATETIME(3) NULL,
  ApplicationType VARCHAR(50) NULL,
  Product VARCHAR(100) NULL,
  Rate DECIMAL(18,4) NULL,
  UnitName VARCHAR(20) NULL,
  Operator VARCHAR(100) NULL,
  KEY IX_CW_FieldApplication (PMFieldCroppingID)
);

-- Production jobs and their lines (018 Production owns them) as far as VW_ProductionJobLines reads them.
CREATE TABLE IF NOT EXISTS PM_ProductionJob (ProductionJobID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_ProductionJob
  ADD COLUMN IF NOT EXISTS JobRef VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS ProductionNo VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS PM_ProductionJobLine (ProductionLineID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_ProductionJobLine
  ADD COLUMN IF NOT EXISTS ProductionJobID INT NULL,
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS Quantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS DUDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS StartTime DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS FinishTime DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0;
