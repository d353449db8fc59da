-- 015 Dispatch: the lorries (PM_Dispatch), what is loaded on them (PM_DispatchItems) and customer returns
-- (PM_SalesOrderReturns), with the sales order and stock tables their jobs read. Tables other parts own (sales orders
-- 020, stock batches 021) are created here only when missing, key first and each column added if missing, so the
-- part that owns one adds its own columns whichever loads first.

-- A lorry. The columns named by the lorry controls' Tags (frmDispatch tlpLorry). CustomerID is the depot (a
-- PM_Customer row whose ParentCustomerID is the customer); DepartureAirport/ArrivalAirport are PM_Location IDs.
CREATE TABLE IF NOT EXISTS PM_Dispatch (DispatchID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_Dispatch
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS GDN VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS CustomerID INT NULL,
  ADD COLUMN IF NOT EXISTS DispatchDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS ETA DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS ConsignmentNo VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS LorryReg VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS Haulier VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS Driver VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS AirlineName VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS FlightRef VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS DeparturePort VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS ArrivalPort VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS DepartureAirport INT NULL,
  ADD COLUMN IF NOT EXISTS ArrivalAirport INT NULL,
  ADD COLUMN IF NOT EXISTS Complete BOOLEAN NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS Dispatched DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL,
  -- the lorry registration under the name the dispatch note (RPT_Dispatch) reads
  ADD COLUMN IF NOT EXISTS VehicleReg VARCHAR(50) AS (LorryReg) VIRTUAL;

-- One row per stock item of a batch loaded on a lorry, per order line and lorry position (1-26).
CREATE TABLE IF NOT EXISTS PM_DispatchItems (DispatchItemID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_DispatchItems
  ADD COLUMN IF NOT EXISTS DispatchID INT NULL,
  ADD COLUMN IF NOT EXISTS StockItemID INT NULL,
  ADD COLUMN IF NOT EXISTS SalesItemID INT NULL,
  ADD COLUMN IF NOT EXISTS Position INT NULL,
  ADD COLUMN IF NOT EXISTS Quantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS NetWeight DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS DispatchTemp DECIMAL(9,2) NULL,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL,
  ADD INDEX IF NOT EXISTS IX_PM_DispatchItems_Dispatch (DispatchID);

-- Sales orders (020). OrderStatus: 1 forecast, 2 confirmed (open for dispatch), 3 closed. CustomerID is the depot.
CREATE TABLE IF NOT EXISTS PM_SalesOrder (SalesOrderID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_SalesOrder
  ADD COLUMN IF NOT EXISTS CustomerID INT NULL,
  ADD COLUMN IF NOT EXISTS OrderNo VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS OrderRef VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS OrderDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS DateRequired DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS OrderStatus INT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- Order lines: Quantity of the stock code ordered; UnitQuantity of the unit (pack, StockTypeID 10) UnitStockCodeID.
CREATE TABLE IF NOT EXISTS PM_SalesOrderItems (SalesItemID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_SalesOrderItems
  ADD COLUMN IF NOT EXISTS SalesOrderID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS Quantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS UnitStockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS UnitQuantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- Customer returns (frmCustomerReturns). ItemCount: the returned quantity of the order line's stock code.
CREATE TABLE IF NOT EXISTS PM_SalesOrderReturns (SalesReturnID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_SalesOrderReturns
  ADD COLUMN IF NOT EXISTS CustomerID INT NULL,
  ADD COLUMN IF NOT EXISTS SalesItemID INT NULL,
  ADD COLUMN IF NOT EXISTS Barcode VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS LocationID INT NULL,
  ADD COLUMN IF NOT EXISTS StoreID INT NULL,
  ADD COLUMN IF NOT EXISTS ItemCount DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS UnitStockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS UnitQuantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS PalletStockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS GrossWeight DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS NetWeight DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS Rejected BOOLEAN NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS DateReturned DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- Stock (021): the items of a batch, which VW_SalesOrders reads for what has gone on lorries, and the flag a
-- dispatch sets on the allocations it picks.
CREATE TABLE IF NOT EXISTS PM_StockBatchItems (StockItemID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_StockBatchItems
  ADD COLUMN IF NOT EXISTS StockBatchID INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0;
CREATE TABLE IF NOT EXISTS PM_StockBatchAllocation (StockAllocationID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_StockBatchAllocation
  ADD COLUMN IF NOT EXISTS Picked BOOLEAN NOT NULL DEFAULT 0;

-- How a unit's quantities are counted (APP_Unit, core): 1 by weight, 2 by count.
ALTER TABLE APP_Unit ADD COLUMN IF NOT EXISTS QuantityType INT NULL;
