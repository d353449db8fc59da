-- 019 Quality Control: the arrival/production reject checks (PM_ArrivalQACheck with its stock line and defect counts),
-- the defect list, the QA actions a batch can get, and the deliveries (GRNs) the checks are made against. Tables
-- other parts own (goods intake, stock batches) are created only when missing, key first and columns added if
-- missing, as 021 does, so whichever part loads first the columns of both are there.

-- ---------- the defect list (frmRejectAdmin); DefectLevel 3 high, 2 medium, 1 low; RecordStatus 201 deleted ----------
CREATE TABLE IF NOT EXISTS PM_ArrivalQADefects (
  ArrivalQADefectID INT AUTO_INCREMENT PRIMARY KEY, DefectName VARCHAR(100) NULL, DefectLevel INT NULL,
  ListIndex INT NULL, Hide BOOLEAN NOT NULL DEFAULT 0, RecordStatus INT NOT NULL DEFAULT 0, Updated DATETIME(3) NULL);

-- ---------- reject checks (frmRejectCheck writes, frmRejectWeights edits) ----------
-- RejectType 1 arrival, 2 production. SampleCount = reject crates, UsableSize = gross weight, SampleSize = reject
-- weight. QAFlag: APP_QAStatus. Exported: sent on to the accounts (then no longer editable).
CREATE TABLE IF NOT EXISTS PM_ArrivalQACheck (
  ArrivalQAID INT AUTO_INCREMENT PRIMARY KEY, LocationID INT NULL, SampleCount DECIMAL(18,4) NULL,
  UsableSize DECIMAL(18,4) NULL, SampleSize DECIMAL(18,4) NULL, RejectType INT NOT NULL DEFAULT 1, QAFlag INT NULL,
  UserID INT NULL, DateEntered DATETIME(3) NULL, Exported BOOLEAN NOT NULL DEFAULT 0,
  RecordStatus INT NOT NULL DEFAULT 0, Updated DATETIME(3) NULL);

-- What a check was made on: the delivery (GRN), supplier, consignment line, batch barcode and field cropping.
CREATE TABLE IF NOT EXISTS PM_ArrivalQACheckStock (
  ArrivalQAStockID INT AUTO_INCREMENT PRIMARY KEY, ArrivalQAID INT NOT NULL, GRN VARCHAR(50) NULL,
  SupplierID INT NULL, ConsignmentItemID INT NULL, Barcode VARCHAR(50) NULL, PalletNo INT NULL,
  SupplierRef VARCHAR(100) NULL, RecordStatus INT NOT NULL DEFAULT 0, Updated DATETIME(3) NULL,
  KEY (ArrivalQAID), KEY (GRN));

-- The defects found by a check, with their count (a percentage of the sample).
CREATE TABLE IF NOT EXISTS PM_ArrivalQACheckVariable (
  ArrivalQAVariableID INT AUTO_INCREMENT PRIMARY KEY, ArrivalQAID INT NOT NULL, ArrivalQADefectID INT NULL,
  DefectCount INT NULL, RecordStatus INT NOT NULL DEFAULT 0, Updated DATETIME(3) NULL, KEY (ArrivalQAID));

-- ---------- QA actions on a stock batch (frmStockQAStatus offers those with a ListIndex) ----------
-- QAStatusID: the APP_QAStatus a batch takes; 3 is the fail path (stock moved out, batch closed).
-- SupplierRejectionReport: listed on the supplier rejection report.
CREATE TABLE IF NOT EXISTS APP_QAAction (
  QAActionID INT PRIMARY KEY, QAAction VARCHAR(100) NOT NULL, ResourceID VARCHAR(50) NOT NULL, QAStatusID INT NULL,
  ListIndex INT NULL, SupplierRejectionReport BOOLEAN NOT NULL DEFAULT 0);

-- The QA status list (000_core's) in the order frmStockQAStatus lists it.
ALTER TABLE APP_QAStatus ADD COLUMN IF NOT EXISTS ListIndex INT NULL;

-- ---------- deliveries: one GRN per supplier delivery at an intake location (RecordStatus < 80 open) ----------
CREATE TABLE IF NOT EXISTS PM_Delivery (DeliveryID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_Delivery
  ADD COLUMN IF NOT EXISTS GRN VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS SupplierID INT NULL,
  ADD COLUMN IF NOT EXISTS DispatchDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS DateArrived DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL,
  ADD INDEX IF NOT EXISTS IX_PM_Delivery_GRN (GRN);

-- ---------- other parts' tables, with the columns the reject jobs read (types as 021 defines them) ----------
CREATE TABLE IF NOT EXISTS PM_GoodsIntake (GoodsIntakeID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_GoodsIntake
  ADD COLUMN IF NOT EXISTS Barcode VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS SupplierID INT NULL,
  ADD COLUMN IF NOT EXISTS DeliveryID INT NULL,
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS ConsignmentItemID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS UnitStockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS PMFieldCroppingGUID CHAR(36) NULL,
  ADD COLUMN IF NOT EXISTS ItemCount DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS UnitQuantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS NetWeight DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS DateArrived DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

CREATE TABLE IF NOT EXISTS PM_StockBatchQAAction (StockQAActionID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_StockBatchQAAction
  ADD COLUMN IF NOT EXISTS StockBatchID INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS QAActionID INT NULL,
  ADD COLUMN IF NOT EXISTS ActionDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS QAFlag INT NULL,
  ADD COLUMN IF NOT EXISTS StockQuantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS StockPercentage DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS Comments VARCHAR(1000) NULL,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS MachineName VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;
