-- 015 Dispatch views.

-- Live lorries with their depot (DepotID = PM_Dispatch.CustomerID) and its customer (CustomerID, the depot's head
-- customer or the depot itself). DisplayAs names a lorry in the combos: GDN, dispatch date and registration.
CREATE OR REPLACE VIEW VW_Dispatch AS
  SELECT d.DispatchID, d.LocationID, l.LocationName AS DispatchLocation, d.GDN, d.CustomerID AS DepotID,
         IFNULL(dep.ParentCustomerID, d.CustomerID) AS CustomerID,
         IFNULL(cus.CustomerCode, dep.CustomerCode) AS CustomerCode, IFNULL(cus.CustomerName, dep.CustomerName) AS CustomerName,
         dep.CustomerCode AS DepotCode, dep.CustomerName AS DepotName,
         CONCAT(IFNULL(cus.CustomerName, dep.CustomerName), IF(dep.ParentCustomerID IS NULL, '', CONCAT(' - ', dep.CustomerName))) AS DepotDisplay,
         CONCAT('GDN ', IFNULL(d.GDN, ''), ' ', IFNULL(DATE_FORMAT(d.DispatchDate, '%d/%m/%Y'), ''),
                IF(IFNULL(d.LorryReg, '') = '', '', CONCAT(' (', d.LorryReg, ')'))) AS DisplayAs,
         d.DispatchDate, d.ETA, d.ConsignmentNo, d.LorryReg, d.Haulier, d.Driver, d.AirlineName, d.FlightRef,
         d.DeparturePort, d.ArrivalPort, d.DepartureAirport, d.ArrivalAirport, d.Complete, d.UserID, d.Dispatched,
         d.RecordStatus, d.Updated
    FROM PM_Dispatch d
    LEFT JOIN PM_Customer dep ON dep.CustomerID = d.CustomerID
    LEFT JOIN PM_Customer cus ON cus.CustomerID = dep.ParentCustomerID
    LEFT JOIN PM_Location l ON l.LocationID = d.LocationID
   WHERE d.RecordStatus < 201;

-- Sales order lines with what has gone on lorries against them: QuantityPicked of the ordered stock code,
-- UnitsPicked of the line's unit (pack). DepotID is the order's customer row, CustomerID its head customer.
CREATE OR REPLACE VIEW VW_SalesOrders AS
  SELECT o.SalesOrderID, o.OrderNo, o.OrderRef, o.OrderDate, o.DateRequired, o.OrderStatus,
         o.CustomerID AS DepotID, IFNULL(c.ParentCustomerID, o.CustomerID) AS CustomerID, c.CustomerName,
         i.SalesItemID, i.StockCodeID, s.StockCode, s.Description, u.UnitName,
         i.Quantity AS QuantityOrdered,
         (SELECT SUM(di.Quantity) FROM PM_DispatchItems di JOIN PM_StockBatchItems bi ON bi.StockItemID = di.StockItemID
           WHERE di.SalesItemID = i.SalesItemID AND di.RecordStatus < 201 AND bi.StockCodeID = i.StockCodeID) AS QuantityPicked,
         s.PalletQuantity, i.UnitStockCodeID, i.UnitQuantity, us.Description AS UnitDescription,
         (SELECT SUM(di.Quantity) FROM PM_DispatchItems di JOIN PM_StockBatchItems bi ON bi.StockItemID = di.StockItemID
           WHERE di.SalesItemID = i.SalesItemID AND di.RecordStatus < 201 AND bi.StockCodeID = i.UnitStockCodeID) AS UnitsPicked
    FROM PM_SalesOrder o
    LEFT JOIN PM_Customer c ON c.CustomerID = o.CustomerID
    LEFT JOIN PM_SalesOrderItems i ON i.SalesOrderID = o.SalesOrderID AND i.RecordStatus < 201
    LEFT JOIN PM_StockCode s ON s.StockCodeID = i.StockCodeID
    LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
    LEFT JOIN PM_StockCode us ON us.StockCodeID = i.UnitStockCodeID
   WHERE o.RecordStatus < 201;

-- frmDispatch moves a lorry item to another position through this view (the selected item's DispatchItemID).
CREATE OR REPLACE VIEW VW_UP_DispatchItem AS
  SELECT di.DispatchItemID AS SelDispatchItemID, di.Position, di.Updated FROM PM_DispatchItems di;

-- The core VW_StockCode (000_core/20_views.sql) with the QuantityType of the stock code's unit, which the customer
-- returns screen reads.
CREATE OR REPLACE VIEW VW_StockCode AS
  SELECT s.*, CONCAT(IFNULL(s.StockCode, ''), ' - ', IFNULL(s.Description, '')) AS DisplayText,
         CONCAT(IFNULL(s.StockCode, ''), ' - ', IFNULL(s.Description, ''), ' (', IFNULL(u.UnitName, 'no unit'), ')') AS DisplayTextUnit,
         u.UnitName, t.StockType, u.QuantityType
    FROM PM_StockCode s
    LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
    LEFT JOIN APP_StockType t ON t.StockTypeID = s.StockTypeID
   WHERE s.RecordStatus < 201 AND s.Hide = 0;
