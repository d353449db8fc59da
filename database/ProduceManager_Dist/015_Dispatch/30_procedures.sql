-- 015 Dispatch: procedures its jobs call. Parameters keep the code's names without @; every column is qualified,
-- so a parameter never stands for a column of that name. Stock quantities come from 021's VW_StockItems.
DELIMITER //

-- The depots goods can be dispatched to: each customer's depots, and a customer without depots as its own depot.
CREATE OR REPLACE PROCEDURE QRY_Customer_DispatchCombo()
BEGIN
  SELECT IFNULL(c.CustomerName, d.CustomerName) AS CustomerName, IFNULL(IFNULL(c.CustomerCode, d.CustomerCode), '') AS CustomerCode,
         d.CustomerName AS DepotName, IFNULL(d.CustomerCode, '') AS DepotCode, d.CustomerID AS DepotID
    FROM PM_Customer d LEFT JOIN PM_Customer c ON c.CustomerID = d.ParentCustomerID
   WHERE d.RecordStatus < 201 AND d.Hide = 0
     AND (d.ParentCustomerID IS NOT NULL
          OR NOT EXISTS (SELECT 1 FROM PM_Customer x WHERE x.ParentCustomerID = d.CustomerID AND x.RecordStatus < 201))
   ORDER BY 1, 3;
END//

-- The last lorry position used on the dispatch with this delivery note on this date (0 when none), which is the
-- list index of the next position (positions are 1-based).
CREATE OR REPLACE PROCEDURE QRY_GetNextDispatchPosition(IN GDN VARCHAR(50), IN DispatchDate DATETIME(3))
BEGIN
  SELECT IFNULL(MAX(di.Position), 0) AS NextPosition
    FROM PM_Dispatch d JOIN PM_DispatchItems di ON di.DispatchID = d.DispatchID AND di.RecordStatus < 201
   WHERE d.RecordStatus < 201 AND d.GDN = GDN AND DATE(d.DispatchDate) = DATE(DispatchDate);
END//

-- The sales orders loaded on a dispatch, first loaded first.
CREATE OR REPLACE PROCEDURE QRY_Dispatch_SalesOrderList(IN DispatchID INT)
BEGIN
  SELECT oi.SalesOrderID, MIN(o.OrderRef) AS OrderRef, MIN(di.DispatchItemID) AS FirstItem
    FROM PM_DispatchItems di
    JOIN PM_SalesOrderItems oi ON oi.SalesItemID = di.SalesItemID
    JOIN PM_SalesOrder o ON o.SalesOrderID = oi.SalesOrderID
   WHERE di.DispatchID = DispatchID AND di.RecordStatus < 201
   GROUP BY oi.SalesOrderID
   ORDER BY FirstItem;
END//

-- The lines of an order still to dispatch (ordered more than has gone on lorries).
CREATE OR REPLACE PROCEDURE QRY_GetSalesOrderProducts(IN SalesOrderID INT)
BEGIN
  SELECT v.SalesItemID,
         CONCAT(IFNULL(v.StockCode, ''), ' - ', IFNULL(v.Description, ''), ' (',
                TRIM(TRAILING '.' FROM TRIM(TRAILING '0' FROM CAST(IFNULL(v.QuantityOrdered, 0) - IFNULL(v.QuantityPicked, 0) AS CHAR))),
                ' ', IFNULL(v.UnitName, ''), ')') AS DisplayText
    FROM VW_SalesOrders v
   WHERE v.SalesOrderID = SalesOrderID AND v.SalesItemID IS NOT NULL
     AND IFNULL(v.QuantityOrdered, 0) - IFNULL(v.QuantityPicked, 0) > 0
   ORDER BY v.StockCode;
END//

-- Stock at the dispatch site (locations under the same top location) that can go on an order line: open, QA
-- released (checked) batches of the line's stock code with stock left. Free: not allocated to any order line;
-- allocated: allocated to this line and not yet picked.
CREATE OR REPLACE PROCEDURE QRY_Dispatch_Stock(IN SalesItemID INT, IN LocationID INT, IN Allocated INT)
BEGIN
  SELECT si.StockBatchID, si.Barcode, b.BatchRef AS PalletNo, si.FirstMovement, si.TotalQuantity, si.UnitName,
         pk.TotalQuantity AS UnitQuantity, pk.Description AS UnitDescription
    FROM PM_SalesOrderItems oi
    JOIN VW_StockItems si ON si.StockCodeID = oi.StockCodeID AND si.StockTypeID < 10
    JOIN PM_StockBatch b ON b.StockBatchID = si.StockBatchID
    LEFT JOIN VW_StockItems pk ON pk.StockBatchID = si.StockBatchID AND pk.StockTypeID = 10
   WHERE oi.SalesItemID = SalesItemID AND si.Closed = 0 AND si.QAStatus = 3 AND si.TotalQuantity > 0
     AND si.LocationID IN (SELECT t.LocationID FROM FNC_GetTopLocationID t
                            WHERE t.TopLocationID = (SELECT t2.TopLocationID FROM FNC_GetTopLocationID t2 WHERE t2.LocationID = LocationID))
     AND IF(Allocated = 1,
            EXISTS (SELECT 1 FROM PM_StockBatchAllocation a WHERE a.StockItemID = si.StockItemID AND a.SalesItemID = SalesItemID
                       AND a.Picked = 0 AND a.RecordStatus < 201),
            NOT EXISTS (SELECT 1 FROM PM_StockBatchAllocation a WHERE a.StockItemID = si.StockItemID AND a.RecordStatus < 201))
   ORDER BY si.FirstMovement, si.Barcode;
END//

CREATE OR REPLACE PROCEDURE QRY_Dispatch_Stock_Free(IN SalesItemID INT, IN LocationID INT)
BEGIN
  CALL QRY_Dispatch_Stock(SalesItemID, LocationID, 0);
END//

CREATE OR REPLACE PROCEDURE QRY_Dispatch_Stock_Allocated(IN SalesItemID INT, IN LocationID INT)
BEGIN
  CALL QRY_Dispatch_Stock(SalesItemID, LocationID, 1);
END//

-- The batches a combined pallet was made from, each with the line of this order for its stock code (SalesItemID
-- NULL when the order has none).
CREATE OR REPLACE PROCEDURE QRY_CombinedPallet_SalesOrderList(IN StockBatchID INT, IN SalesOrderID INT)
BEGIN
  SELECT src.SourceBatchID, si.Barcode, si.DisplayText AS StockCode, si.TotalQuantity, si.DateAdded,
         (SELECT MIN(oi.SalesItemID) FROM PM_SalesOrderItems oi
           WHERE oi.SalesOrderID = SalesOrderID AND oi.StockCodeID = si.StockCodeID AND oi.RecordStatus < 201) AS SalesItemID
    FROM PM_StockBatchSource src
    JOIN VW_StockItems si ON si.StockBatchID = src.SourceBatchID AND si.StockTypeID < 10
   WHERE src.StockBatchID = StockBatchID AND src.RecordStatus < 201
   ORDER BY si.Barcode;
END//

-- What is on a lorry. DispatchItemID first and Position second (frmDispatch reads them by index); the quantity,
-- net weight and unit quantity columns (5-7) are totalled. Packs (StockTypeID 10) count as units; pallets and
-- other packaging show their quantity.
CREATE OR REPLACE PROCEDURE QRY_DispatchItems(IN DispatchID INT)
BEGIN
  SELECT di.DispatchItemID, di.Position, si.Barcode, si.StockCode, REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         IF(si.StockTypeID = 10, NULL, di.Quantity) AS Quantity, di.NetWeight,
         IF(si.StockTypeID = 10, di.Quantity, NULL) AS UnitQuantity, IF(si.StockTypeID = 10, REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), ''), NULL) AS UnitDescription,
         o.OrderRef, di.DispatchTemp
    FROM PM_DispatchItems di
    JOIN VW_StockItems si ON si.StockItemID = di.StockItemID
    LEFT JOIN PM_SalesOrderItems oi ON oi.SalesItemID = di.SalesItemID
    LEFT JOIN PM_SalesOrder o ON o.SalesOrderID = oi.SalesOrderID
   WHERE di.DispatchID = DispatchID AND di.RecordStatus < 201
   ORDER BY di.Position, si.Barcode, si.StockTypeID;
END//

-- Takes an item off a lorry: the row is deleted (soft), its dispatch movement undone, the batch reopened and the
-- item's allocations to the order line marked unpicked again.
CREATE OR REPLACE PROCEDURE UP_RemoveDispatchItem(IN DispatchItemID INT)
BEGIN
  DECLARE vItem INT;
  DECLARE vLine INT;
  SELECT di.StockItemID, di.SalesItemID INTO vItem, vLine FROM PM_DispatchItems di WHERE di.DispatchItemID = DispatchItemID;
  UPDATE PM_DispatchItems di SET di.RecordStatus = 201, di.Updated = NOW(3) WHERE di.DispatchItemID = DispatchItemID;
  UPDATE PM_StockBatchMovements m SET m.RecordStatus = 201, m.Updated = NOW(3)
   WHERE m.MovementSource = 12 AND m.MovementSourceID = DispatchItemID AND m.StockItemID = vItem AND m.RecordStatus < 201;
  UPDATE PM_StockBatch b JOIN PM_StockBatchItems i ON i.StockBatchID = b.StockBatchID
     SET b.Closed = 0, b.DateClosed = NULL, b.Updated = NOW(3)
   WHERE i.StockItemID = vItem;
  UPDATE PM_StockBatchAllocation a SET a.Picked = 0, a.Updated = NOW(3)
   WHERE a.StockItemID = vItem AND a.SalesItemID = vLine AND a.RecordStatus < 201;
END//

-- The QA summary of a lorry: each batch loaded with its QA status and latest QA decision, under the lorry header.
CREATE OR REPLACE PROCEDURE RPT_DispatchQASummary(IN DispatchID INT)
BEGIN
  SELECT d.DispatchID, d.GDN, d.DispatchLocation, d.CustomerName, d.DepotName, d.DispatchDate, d.ETA, d.LorryReg, d.Haulier,
         o.OrderRef, di.Position, si.Barcode, si.StockCode, REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         di.Quantity, si.UnitName, di.NetWeight, di.DispatchTemp, qs.QAStatus,
         (SELECT qa.ActionDate FROM PM_StockBatchQAAction qa WHERE qa.StockBatchID = si.StockBatchID AND qa.RecordStatus < 201
           ORDER BY qa.ActionDate DESC, qa.StockQAActionID DESC LIMIT 1) AS QADate,
         (SELECT qa.Comments FROM PM_StockBatchQAAction qa WHERE qa.StockBatchID = si.StockBatchID AND qa.RecordStatus < 201
           ORDER BY qa.ActionDate DESC, qa.StockQAActionID DESC LIMIT 1) AS QAComments
    FROM VW_Dispatch d
    JOIN PM_DispatchItems di ON di.DispatchID = d.DispatchID AND di.RecordStatus < 201
    JOIN VW_StockItems si ON si.StockItemID = di.StockItemID AND si.StockTypeID < 10
    LEFT JOIN APP_QAStatus qs ON qs.QAStatusID = si.QAStatus
    LEFT JOIN PM_SalesOrderItems oi ON oi.SalesItemID = di.SalesItemID
    LEFT JOIN PM_SalesOrder o ON o.SalesOrderID = oi.SalesOrderID
   WHERE d.DispatchID = DispatchID
   ORDER BY di.Position, si.Barcode;
END//

-- The load plan of a lorry: what goes in each position.
CREATE OR REPLACE PROCEDURE RPT_Dispatch_LoadPlan(IN DispatchID INT)
BEGIN
  SELECT d.DispatchID, d.GDN, d.DispatchLocation, d.CustomerName, d.DepotName, d.DispatchDate, d.ETA, d.LorryReg, d.Haulier,
         d.Driver, di.Position, si.Barcode, si.StockCode, REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         si.StockTypeID, di.Quantity, si.UnitName, di.NetWeight, o.OrderRef
    FROM VW_Dispatch d
    JOIN PM_DispatchItems di ON di.DispatchID = d.DispatchID AND di.RecordStatus < 201
    JOIN VW_StockItems si ON si.StockItemID = di.StockItemID
    LEFT JOIN PM_SalesOrderItems oi ON oi.SalesItemID = di.SalesItemID
    LEFT JOIN PM_SalesOrder o ON o.SalesOrderID = oi.SalesOrderID
   WHERE d.DispatchID = DispatchID
   ORDER BY di.Position, si.Barcode, si.StockTypeID;
END//

-- What has been dispatched to a customer (its own orders and its depots'; 0 for every customer): one row per
-- batch of each order line, which frmFindSalesDispatch groups by SalesItemID under the stock code.
CREATE OR REPLACE PROCEDURE QRY_Dispatch_FindItem(IN CustomerID INT)
BEGIN
  SELECT v.CustomerID, v.SalesOrderID, v.SalesItemID, v.StockCode, v.CustomerName, v.OrderRef, v.OrderNo, v.OrderDate,
         si.Barcode, d.GDN, d.DispatchDate, SUM(IF(si.StockTypeID < 10, di.Quantity, 0)) AS Quantity,
         SUM(IF(si.StockTypeID < 10, IFNULL(di.NetWeight, 0), 0)) AS NetWeight,
         SUM(IF(si.StockTypeID = 10, di.Quantity, 0)) AS UnitQuantity
    FROM PM_DispatchItems di
    JOIN PM_Dispatch d ON d.DispatchID = di.DispatchID AND d.RecordStatus < 201
    JOIN VW_StockItems si ON si.StockItemID = di.StockItemID
    JOIN VW_SalesOrders v ON v.SalesItemID = di.SalesItemID
   WHERE di.RecordStatus < 201 AND (IFNULL(CustomerID, 0) = 0 OR v.CustomerID = CustomerID OR v.DepotID = CustomerID)
   GROUP BY v.CustomerID, v.SalesOrderID, v.SalesItemID, v.StockCode, v.CustomerName, v.OrderRef, v.OrderNo, v.OrderDate,
            si.StockBatchID, si.Barcode, d.GDN, d.DispatchDate
   ORDER BY v.OrderDate DESC, v.SalesOrderID DESC, v.StockCode, si.Barcode;
END//

-- The lines of an order that have gone on a lorry (what can come back).
CREATE OR REPLACE PROCEDURE QRY_SalesOrderItem_Dispatched(IN SalesOrderID INT)
BEGIN
  SELECT oi.SalesItemID, CONCAT(IFNULL(s.StockCode, ''), ' - ', IFNULL(s.Description, '')) AS StockCode
    FROM PM_SalesOrderItems oi JOIN PM_StockCode s ON s.StockCodeID = oi.StockCodeID
   WHERE oi.SalesOrderID = SalesOrderID AND oi.RecordStatus < 201
     AND EXISTS (SELECT 1 FROM PM_DispatchItems di WHERE di.SalesItemID = oi.SalesItemID AND di.RecordStatus < 201)
   ORDER BY s.StockCode;
END//

-- The returns booked at a location in the last 30 days, newest first (SalesReturnID first: the screen hides it
-- and deletes by it; Barcode: the label it reprints).
CREATE OR REPLACE PROCEDURE QRY_SalesOrderReturns_Previous(IN LocationID INT)
BEGIN
  SELECT r.SalesReturnID, r.Barcode, r.DateReturned, c.CustomerName, o.OrderRef, s.StockCode, r.ItemCount, r.UnitQuantity,
         r.GrossWeight, r.NetWeight, r.Rejected
    FROM PM_SalesOrderReturns r
    LEFT JOIN PM_Customer c ON c.CustomerID = r.CustomerID
    LEFT JOIN PM_SalesOrderItems oi ON oi.SalesItemID = r.SalesItemID
    LEFT JOIN PM_SalesOrder o ON o.SalesOrderID = oi.SalesOrderID
    LEFT JOIN PM_StockCode s ON s.StockCodeID = oi.StockCodeID
   WHERE r.LocationID = LocationID AND r.RecordStatus < 201 AND r.DateReturned >= DATE_SUB(NOW(), INTERVAL 30 DAY)
   ORDER BY r.DateReturned DESC, r.SalesReturnID DESC;
END//

-- Deletes a customer return (soft): its stock movements into the batch are undone, and the batch is closed when
-- it has no stock left.
CREATE OR REPLACE PROCEDURE UP_RemoveCustomerReturn(IN StockBatchID INT, IN ReturnID INT)
BEGIN
  UPDATE PM_SalesOrderReturns r SET r.RecordStatus = 201, r.Updated = NOW(3) WHERE r.SalesReturnID = ReturnID;
  UPDATE PM_StockBatchMovements m JOIN PM_StockBatchItems i ON i.StockItemID = m.StockItemID
     SET m.RecordStatus = 201, m.Updated = NOW(3)
   WHERE i.StockBatchID = StockBatchID AND m.MovementSource = 16 AND m.MovementSourceID = ReturnID AND m.RecordStatus < 201;
  UPDATE PM_StockBatch b SET b.Closed = 1, b.DateClosed = NOW(3), b.Updated = NOW(3)
   WHERE b.StockBatchID = StockBatchID
     AND NOT EXISTS (SELECT 1 FROM VW_StockItems si WHERE si.StockBatchID = b.StockBatchID AND si.TotalQuantity > 0);
END//

DELIMITER ;
