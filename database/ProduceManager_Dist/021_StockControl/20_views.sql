-- 021 Stock Control views. VW_StockItems is each live stock item of a batch with its totals from the movements;
-- the others read it. Views other parts own are created here only when missing.

CREATE OR REPLACE VIEW VW_StockItems AS
  SELECT i.StockItemID, i.StockBatchID, i.StockCodeID, i.SupplierID, i.UseByDate, i.RecordStatus,
         b.Barcode, b.BatchType, b.LocationID, b.Closed, b.DateClosed, b.QAStatus, b.DateAdded,
         s.StockCode, CONCAT(IFNULL(s.StockCode, ''), ': ', IFNULL(s.Description, '')) AS Description,
         CONCAT(IFNULL(s.StockCode, ''), ' - ', IFNULL(s.Description, '')) AS DisplayText,
         s.StockTypeID, u.UnitName, s.DefaultUnitID, IFNULL(s.DefaultWeight, 0) AS DefaultWeight,
         IFNULL(m.TotalQuantity, 0) AS TotalQuantity, IFNULL(m.TotalWeight, 0) AS TotalWeight,
         m.FirstMovement, m.LastMovement
    FROM PM_StockBatchItems i
    JOIN PM_StockBatch b ON b.StockBatchID = i.StockBatchID
    JOIN PM_StockCode s ON s.StockCodeID = i.StockCodeID
    LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
    LEFT JOIN (SELECT mv.StockItemID, SUM(mv.Quantity) AS TotalQuantity, SUM(IFNULL(mv.NetWeight, 0)) AS TotalWeight,
                      MIN(mv.MovementDate) AS FirstMovement, MAX(mv.MovementDate) AS LastMovement
                 FROM PM_StockBatchMovements mv WHERE mv.RecordStatus < 201 GROUP BY mv.StockItemID) m
      ON m.StockItemID = i.StockItemID
   WHERE i.RecordStatus < 201;

-- A batch with each of its items.
CREATE OR REPLACE VIEW VW_StockBatch AS
  SELECT b.StockBatchID, b.Barcode, b.LocationID, b.BatchType, b.QAStatus, b.Closed, b.DateClosed, b.DateAdded,
         b.RecordStatus, si.StockItemID, si.StockCodeID, si.StockTypeID, si.TotalQuantity, si.TotalWeight
    FROM PM_StockBatch b JOIN VW_StockItems si ON si.StockBatchID = b.StockBatchID;

-- Packaging batches' movements (issues are negative), with where each issue went.
CREATE OR REPLACE VIEW VW_PackagingStockView AS
  SELECT m.StockMovementID, m.StockItemID, si.StockBatchID, si.Barcode, si.StockCodeID, si.DisplayText,
         CAST(m.Quantity AS SIGNED) AS Quantity, m.MovementDate, m.MovementSource, m.MovementSourceID, m.MovementRef,
         m.Comments,
         CASE m.MovementSource WHEN 112 THEN su.SupplierName WHEN 113 THEN cu.CustomerName
              WHEN 110 THEN ug.GroupName WHEN 111 THEN pj.JobRef ELSE ms.Movement END AS MovementText,
         IF(m.Quantity < 0, 'Out', 'In') AS MovementGroup
    FROM PM_StockBatchMovements m
    JOIN VW_StockItems si ON si.StockItemID = m.StockItemID
    LEFT JOIN APP_MovementSources ms ON ms.MovementTypeID = m.MovementSource
    LEFT JOIN PM_Supplier su ON m.MovementSource = 112 AND su.SupplierID = m.MovementSourceID
    LEFT JOIN PM_Customer cu ON m.MovementSource = 113 AND cu.CustomerID = m.MovementSourceID
    LEFT JOIN PM_UserGroup ug ON m.MovementSource = 110 AND ug.UserGroupID = m.MovementSourceID
    LEFT JOIN PM_ProductionJob pj ON m.MovementSource = 111 AND pj.ProductionJobID = m.MovementSourceID
   WHERE m.RecordStatus < 201 AND si.BatchType = 2;

-- Owned by other parts; created only when missing.
CREATE VIEW IF NOT EXISTS VW_ProductionJob AS
  SELECT j.ProductionJobID, j.JobRef, j.ProductionNo FROM PM_ProductionJob j WHERE j.RecordStatus < 201;

CREATE VIEW IF NOT EXISTS VW_SalesOrders AS
  SELECT o.SalesOrderID, o.OrderRef, o.OrderDate, o.OrderStatus, o.CustomerID AS DepotID,
         IFNULL(c.ParentCustomerID, o.CustomerID) AS CustomerID, c.CustomerName
    FROM PM_SalesOrder o LEFT JOIN PM_Customer c ON c.CustomerID = o.CustomerID
   WHERE o.RecordStatus < 201;

CREATE VIEW IF NOT EXISTS VW_SalesOrderReturns AS
  SELECT r.*, si.StockCodeID, si.SalesOrderID
    FROM PM_SalesOrderReturns r LEFT JOIN PM_SalesOrderItems si ON si.SalesItemID = r.SalesItemID
   WHERE r.RecordStatus < 201;

CREATE VIEW IF NOT EXISTS VW_Dispatch AS
  SELECT d.* FROM PM_Dispatch d WHERE d.RecordStatus < 201;

-- The stock batches that went into a job's outputs.
CREATE VIEW IF NOT EXISTS VW_Production_Barcode_Job AS
  SELECT o.ProductionOutputID, o.ProductionJobID, i.DateIn, si.Barcode AS SourceBarcode
    FROM PM_ProductionJobOutput o
    JOIN PM_ProductionJobInput i ON i.ProductionJobID = o.ProductionJobID AND i.RecordStatus < 201
    JOIN VW_StockItems si ON si.StockItemID = i.StockItemID;
