-- 020 Sales Orders views.

-- Sales order lines (015's VW_SalesOrders, which this replaces, with the same columns and more). DepotID is the
-- order's depot: PM_SalesOrder.DepotID where frmSalesForecast wrote one, else the order's customer row; CustomerID
-- is its head customer. QuantityPicked/UnitsPicked: what has gone on lorries of the ordered stock code / its unit.
-- TEMPTABLE, so that its worked-out columns (DepotID, CustomerID, ...) keep their names in a GROUP BY query through
-- the SQL Server stand-in (MariaDB gives a merged view's expression no base column there).
CREATE OR REPLACE ALGORITHM=TEMPTABLE VIEW VW_SalesOrders AS
  SELECT o.SalesOrderID, o.OrderNo, o.OrderRef, o.OrderDate, o.DateRequired, o.OrderStatus,
         IFNULL(o.DepotID, o.CustomerID) AS DepotID,
         IF(o.DepotID IS NULL, IFNULL(c.ParentCustomerID, o.CustomerID), o.CustomerID) AS CustomerID, c.CustomerName,
         i.SalesItemID, i.StockCodeID, s.StockCode, s.Description, u.UnitName,
         i.QuantityOrdered,
         (SELECT SUM(di.Quantity) FROM PM_DispatchItems di JOIN PM_StockBatchItems bi ON bi.StockItemID = di.StockItemID
           WHERE di.SalesItemID = i.SalesItemID AND di.RecordStatus < 201 AND bi.StockCodeID = i.StockCodeID) AS QuantityPicked,
         (SELECT SUM(di.Quantity) FROM PM_DispatchItems di JOIN PM_Dispatch d ON d.DispatchID = di.DispatchID AND d.Complete = 1 AND d.RecordStatus < 201
            JOIN PM_StockBatchItems bi ON bi.StockItemID = di.StockItemID
           WHERE di.SalesItemID = i.SalesItemID AND di.RecordStatus < 201 AND bi.StockCodeID = i.StockCodeID) AS QuantityDispatched,
         s.PalletQuantity, i.UnitStockCodeID, i.UnitQuantity, us.Description AS UnitDescription,
         (SELECT SUM(di.Quantity) FROM PM_DispatchItems di JOIN PM_StockBatchItems bi ON bi.StockItemID = di.StockItemID
           WHERE di.SalesItemID = i.SalesItemID AND di.RecordStatus < 201 AND bi.StockCodeID = i.UnitStockCodeID) AS UnitsPicked,
         i.UnitPrice, i.ItemRef, s.StockCodeGroup, s.StockCodeSubGroup
    FROM PM_SalesOrder o
    LEFT JOIN PM_Customer c ON c.CustomerID = IFNULL(o.DepotID, o.CustomerID)
    LEFT JOIN PM_SalesOrderItems i ON i.SalesOrderID = o.SalesOrderID AND i.RecordStatus < 201
    LEFT JOIN PM_StockCode s ON s.StockCodeID = i.StockCodeID
    LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
    LEFT JOIN PM_StockCode us ON us.StockCodeID = i.UnitStockCodeID
   WHERE o.RecordStatus < 201;

-- The sales forecast (frmViewSalesForecast): the live lines of forecast orders (OrderStatus 1) with their depot
-- (DepotID, CustomerName) and head customer (CustomerID).
CREATE OR REPLACE VIEW VW_SalesForecast AS
  SELECT v.SalesOrderID, v.SalesItemID, v.OrderDate, v.DateRequired, v.DepotID, v.CustomerID, v.CustomerName,
         v.StockCodeID, v.StockCode, v.Description, v.StockCodeGroup, v.StockCodeSubGroup,
         v.QuantityOrdered, v.UnitQuantity, v.UnitPrice
    FROM VW_SalesOrders v
   WHERE v.OrderStatus = 1 AND v.SalesItemID IS NOT NULL;
