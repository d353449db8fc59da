-- 020 Sales Orders: the tables its jobs read and write. PM_SalesOrder and PM_SalesOrderItems are shared with 015
-- Dispatch and 021 Stock Control, so they are created only when missing and each column is added when missing.

-- A sales order. OrderStatus: 1 forecast (provisional, frmSalesForecast's "firm order" of a day), 2 confirmed,
-- 3 closed (dispatched). frmSalesForecast writes the grid customer (a depot) as DepotID and its head customer
-- (FNC_GetTopCustomerID) as CustomerID; orders written with no DepotID have the depot in CustomerID.
CREATE TABLE IF NOT EXISTS PM_SalesOrder (SalesOrderID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_SalesOrder
  ADD COLUMN IF NOT EXISTS CustomerID INT NULL,
  ADD COLUMN IF NOT EXISTS DepotID INT NULL,
  ADD COLUMN IF NOT EXISTS OrderNo VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS OrderRef VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS OrderDate DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS DateRequired DATETIME(3) NULL,
  ADD COLUMN IF NOT EXISTS OrderStatus INT NOT NULL DEFAULT 1,
  ADD COLUMN IF NOT EXISTS Comments VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS MachineName VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

-- An order line. The screens write the ordered quantity as QuantityOrdered; 015/018/021 read it as Quantity, so
-- the two are kept equal by the triggers below. UnitQuantity is the count of the line's unit (UnitStockCodeID).
CREATE TABLE IF NOT EXISTS PM_SalesOrderItems (SalesItemID INT AUTO_INCREMENT PRIMARY KEY);
ALTER TABLE PM_SalesOrderItems
  ADD COLUMN IF NOT EXISTS SalesOrderID INT NULL,
  ADD COLUMN IF NOT EXISTS StockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS Quantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS QuantityOrdered DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS UnitStockCodeID INT NULL,
  ADD COLUMN IF NOT EXISTS UnitQuantity DECIMAL(18,4) NULL,
  ADD COLUMN IF NOT EXISTS UnitPrice DECIMAL(19,4) NULL,
  ADD COLUMN IF NOT EXISTS CurrencyID INT NULL,
  ADD COLUMN IF NOT EXISTS VAT DECIMAL(9,4) NULL,
  ADD COLUMN IF NOT EXISTS ItemRef VARCHAR(50) NULL,
  ADD COLUMN IF NOT EXISTS Comments VARCHAR(255) NULL,
  ADD COLUMN IF NOT EXISTS UserID INT NULL,
  ADD COLUMN IF NOT EXISTS MachineName VARCHAR(100) NULL,
  ADD COLUMN IF NOT EXISTS RecordStatus INT NOT NULL DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  ADD COLUMN IF NOT EXISTS Updated DATETIME(3) NULL;

DELIMITER //
CREATE OR REPLACE TRIGGER TR_PM_SalesOrderItems_Ins BEFORE INSERT ON PM_SalesOrderItems FOR EACH ROW
BEGIN
  IF NEW.QuantityOrdered IS NULL THEN SET NEW.QuantityOrdered = NEW.Quantity; ELSE SET NEW.Quantity = NEW.QuantityOrdered; END IF;
END //
CREATE OR REPLACE TRIGGER TR_PM_SalesOrderItems_Upd BEFORE UPDATE ON PM_SalesOrderItems FOR EACH ROW
BEGIN
  IF NOT (NEW.QuantityOrdered <=> OLD.QuantityOrdered) THEN SET NEW.Quantity = NEW.QuantityOrdered;
  ELSEIF NOT (NEW.Quantity <=> OLD.Quantity) THEN SET NEW.QuantityOrdered = NEW.Quantity; END IF;
END //
DELIMITER ;

-- What the customer reports back on an order line (frmCustomerStock): its accepted and rejected weights, the
-- re-inspected (ASTY) weights, costs and invoicing. QuantityDispatched/ItemsDispatched are entered only for lines
-- with no dispatch recorded (QRY_CustomerStocks HasDispatchData = 0).
CREATE TABLE IF NOT EXISTS PM_CustomerStock (
  CustomerStockID INT AUTO_INCREMENT PRIMARY KEY,
  SalesItemID INT NOT NULL,
  CustomerStockStatusID INT NULL,
  QuantityDispatched DECIMAL(18,4) NULL,
  ItemsDispatched DECIMAL(18,4) NULL,
  QuantityAccepted DECIMAL(18,4) NULL,
  QuantityRejected DECIMAL(18,4) NULL,
  QuantityASTY DECIMAL(18,4) NULL,
  QuantityASTYAccepted DECIMAL(18,4) NULL,
  QuantityASTYRejected DECIMAL(18,4) NULL,
  LabourCost DECIMAL(19,4) NULL,
  RawMaterialCost DECIMAL(19,4) NULL,
  InvoiceNumber VARCHAR(50) NULL,
  ValueInvoiced DECIMAL(19,4) NULL,
  ValueCredited DECIMAL(19,4) NULL,
  Comments VARCHAR(1000) NULL,
  RecordStatus INT NOT NULL DEFAULT 0,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  Updated DATETIME(3) NULL,
  KEY IX_PM_CustomerStock_SalesItem (SalesItemID)
);

-- The statuses a customer stock line has been through (QRY_CustomerStocksHistoryAdd keeps the one it is leaving).
CREATE TABLE IF NOT EXISTS PM_CustomerStockHistory (
  CustomerStockHistoryID INT AUTO_INCREMENT PRIMARY KEY,
  CustomerStockID INT NOT NULL,
  CustomerStockStatusID INT NULL,
  Created DATETIME(3) NULL DEFAULT CURRENT_TIMESTAMP(3),
  KEY IX_PM_CustomerStockHistory (CustomerStockID)
);

CREATE TABLE IF NOT EXISTS APP_CustomerStockStatus (
  CustomerStockStatusID INT NOT NULL PRIMARY KEY,
  CustomerStockStatus VARCHAR(100) NOT NULL,
  ListIndex INT NOT NULL DEFAULT 0
);
