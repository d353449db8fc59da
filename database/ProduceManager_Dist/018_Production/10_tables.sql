-- 018 Production: production jobs (PM_ProductionJob), their lines on the production lines (PM_ProductionJobLine),
-- the stock booked into them (PM_ProductionJobInput) and what comes out (PM_ProductionJobOutput: OutputType 1 final,
-- 2 return, 99 waste), with the lookups the production screens list. Tables other parts own (stock batches 021,
-- goods intake 019) are created here only when missing, key first and each column added if missing, so the part
-- that owns one adds its own columns whichever loads first.

-- A job: the Tags of frmProductionJobs' header controls. JobStatus is an APP_OrderStatus ID; RecordStatus 2 saved,
-- 201 deleted (or a copy from a sales order not yet saved).
CREATE TABLE IF NOT EXISTS PM_ProductionJob (ProductionJobID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_ProductionJob
  ADD COLUMN IF NOT EXISTS JobRef VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS ProductionNo VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS CustomerID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS Quantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS Packout DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS StartTime DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS FinishTime DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS DepotDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS DUDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS UserGroupID INT NULL,
  ADD COLUMN IF NOT EXISTS JobStatus INT NULL,
  ADD COLUMN IF NOT EXISTS Priority INT NULL,
  ADD COLUMN IF NOT EXISTS Comments VARCHAR(1000) NULL,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- A job line: what one production line (LocationID, a PM_Location with ProductionLine = 1) makes for the job.
-- Status is an APP_ProductionStatus ID: 1 planned, 2 started, 3 paused, 4 stopped, 5 closed.
CREATE TABLE IF NOT EXISTS PM_ProductionJobLine (ProductionLineID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_ProductionJobLine
  ADD COLUMN IF NOT EXISTS ProductionJobID INT NULL,
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS ItemRef VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS Quantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS UnitStockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS UnitQuantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS Packout DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS DUDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS StartTime DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS FinishTime DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS Comments VARCHAR(1000) NULL,
  ADD COLUMN IF NOT EXISTS Status INT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL,
  ADD INDEX IF NOT EXISTS IX_PM_ProductionJobLine_Job (ProductionJobID);

-- Stock booked into a job (frmProductionIn): the item, the quantity and weight taken, the line (LocationID) and the
-- site (SourceLocationID).
CREATE TABLE IF NOT EXISTS PM_ProductionJobInput (ProductionInputID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_ProductionJobInput
  ADD COLUMN IF NOT EXISTS ProductionJobID INT NULL,
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS SourceLocationID INT NULL,
  ADD COLUMN IF NOT EXISTS StockItemID INT NULL,
  ADD COLUMN IF NOT EXISTS Quantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS NetWeight DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS DateIn DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- What a job puts out (frmProductionOut, frmProductionWaste): LocationID the store it goes to, SourceLocationID the
-- production line. ItemCount is the items made (or the net weight for weighed stock). DateOut is when it was
-- booked (its stock movement's date).
CREATE TABLE IF NOT EXISTS PM_ProductionJobOutput (ProductionOutputID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_ProductionJobOutput
  ADD COLUMN IF NOT EXISTS ProductionJobID INT NULL,
  ADD COLUMN IF NOT EXISTS Barcode VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS SourceLocationID INT NULL,
  ADD COLUMN IF NOT EXISTS OutputType INT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS SupplierID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS UnitStockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS PalletStockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS ItemCount DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS UnitQuantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS GrossWeight DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS NetWeight DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS ItemRef VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS DateOut DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- Certificates a job's suppliers must hold, and the fields a job takes its produce from.
CREATE TABLE IF NOT EXISTS PM_ProductionJobCertificate (ProductionJobCertificateID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_ProductionJobCertificate
  ADD COLUMN IF NOT EXISTS ProductionJobID INT NULL,
  ADD COLUMN IF NOT EXISTS CertificateID INT NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;
CREATE TABLE IF NOT EXISTS PM_ProductionJobField (ProductionJobFieldID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_ProductionJobField
  ADD COLUMN IF NOT EXISTS ProductionJobID INT NULL,
  ADD COLUMN IF NOT EXISTS PMFieldID INT NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- Lookups: job line statuses, and the order statuses a job's status is chosen from (ResourceID a caption).
CREATE TABLE IF NOT EXISTS APP_ProductionStatus (ProductionStatusID INT PRIMARY KEY);
ALTER TABLE APP_ProductionStatus
  ADD COLUMN IF NOT EXISTS ResourceID VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS ListIndex INT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS APP_OrderStatus (OrderStatusID INT PRIMARY KEY);
ALTER TABLE APP_OrderStatus
  ADD COLUMN IF NOT EXISTS ResourceID VARCHAR(20) NULL,
  ADD COLUMN IF NOT EXISTS ListIndex INT NOT NULL DEFAULT 0;

-- ---------- other parts' tables the production views read (owned by 019 goods intake, 021 stock) ----------
CREATE TABLE IF NOT EXISTS PM_GoodsIntake (GoodsIntakeID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_GoodsIntake
  ADD COLUMN IF NOT EXISTS Barcode VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS SupplierID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS PMFieldCroppingGUID CHAR(36) NULL,
  ADD COLUMN IF NOT EXISTS ItemCount DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS UnitQuantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS NetWeight DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS DateArrived DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- A sales order line's item reference, which a job copied from the order takes (frmProductionJobs
-- CopyFromSalesOrder reads VW_SalesOrders.ItemRef).
CREATE TABLE IF NOT EXISTS PM_SalesOrderItems (SalesItemID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_SalesOrderItems ADD COLUMN IF NOT EXISTS ItemRef VARCHAR(100) NULL;

-- The stock batch barcodes VW_Production_Barcode_Time reads (021 owns these tables and adds the rest).
CREATE TABLE IF NOT EXISTS PM_StockBatch (StockBatchID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_StockBatch ADD COLUMN IF NOT EXISTS Barcode VARCHAR(50) NOT NULL DEFAULT '';
CREATE TABLE IF NOT EXISTS PM_StockBatchItems (StockItemID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_StockBatchItems ADD COLUMN IF NOT EXISTS StockBatchID INT NOT NULL DEFAULT 0;
