-- 020 Sales Orders: procedures. Parameters keep the code's names without @, so every column is qualified by its
-- table. The customers a screen ticked are this user's rows of TEMP_Selected (SelectedID = a PM_Customer row),
-- matched against the order's depot (VW_SalesOrders.DepotID). Weeks are ISO weeks starting on Monday, as
-- SystemFunctions.GetWeekStart counts them.
DELIMITER //

-- frmSalesForecast: one grid row per ticked customer and stock code. Raw (type 1), inspected (2) and final (3) codes
-- as ticked; final codes are those of the customer (or its head customer) and, unless only customer-specific ones
-- are asked for, those of no customer. StockCodeID 0 is every code; StockCodeSubGroup NULL (not sent) every group.
CREATE OR REPLACE PROCEDURE QRY_SalesForecastGrid(IN ShowRaw BOOLEAN, IN ShowInspected BOOLEAN, IN ShowFinal BOOLEAN,
                                                  IN ShowOnlyCustomerSpecific BOOLEAN, IN StockCodeID INT, IN UserID INT,
                                                  IN StockCodeSubGroup VARCHAR(100))
BEGIN
  SELECT s.StockCodeID, c.CustomerID, s.StockCode, c.CustomerName, u.UnitName, s.QuantityPerUnit, s.StockTypeID
    FROM TEMP_Selected t
    JOIN PM_Customer c ON c.CustomerID = t.SelectedID
    JOIN PM_StockCode s ON s.RecordStatus < 201 AND s.Hide = 0
    LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
   WHERE t.UserID = UserID
     AND (IFNULL(StockCodeID, 0) = 0 OR s.StockCodeID = StockCodeID)
     AND (StockCodeSubGroup IS NULL OR s.StockCodeSubGroup = StockCodeSubGroup)
     AND ((ShowRaw AND s.StockTypeID = 1) OR (ShowInspected AND s.StockTypeID = 2)
          OR (ShowFinal AND s.StockTypeID = 3
              AND (s.CustomerID IN (c.CustomerID, c.ParentCustomerID) OR (NOT ShowOnlyCustomerSpecific AND s.CustomerID IS NULL))))
   ORDER BY c.CustomerName, s.StockCode;
END //

-- The forecast (provisional, OrderStatus 1) lines of the ticked customers required in the range, per day.
CREATE OR REPLACE PROCEDURE QRY_SalesForecastGrid_Data(IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN StockCodeID INT, IN UserID INT)
BEGIN
  SELECT v.StockCodeID, v.DepotID, FNC_TrimDate(v.DateRequired) AS DateRequired, v.QuantityOrdered, v.UnitQuantity,
         v.UnitPrice, v.ItemRef
    FROM VW_SalesOrders v JOIN TEMP_Selected t ON t.SelectedID = v.DepotID AND t.UserID = UserID
   WHERE v.OrderStatus = 1 AND v.SalesItemID IS NOT NULL AND v.DateRequired BETWEEN DateFrom AND DateTo
     AND (IFNULL(StockCodeID, 0) = 0 OR v.StockCodeID = StockCodeID);
END //

-- The confirmed and closed (OrderStatus 2 and 3) lines of the ticked customers required in the range, per day.
CREATE OR REPLACE PROCEDURE QRY_SalesForecastGrid_Confirmed(IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN StockCodeID INT, IN UserID INT)
BEGIN
  SELECT v.StockCodeID, v.DepotID, FNC_TrimDate(v.DateRequired) AS DateRequired, v.QuantityOrdered, v.OrderStatus,
         v.SalesItemID
    FROM VW_SalesOrders v JOIN TEMP_Selected t ON t.SelectedID = v.DepotID AND t.UserID = UserID
   WHERE v.OrderStatus >= 2 AND v.SalesItemID IS NOT NULL AND v.DateRequired BETWEEN DateFrom AND DateTo
     AND (IFNULL(StockCodeID, 0) = 0 OR v.StockCodeID = StockCodeID);
END //

-- What has gone on lorries against those lines, per day required.
CREATE OR REPLACE PROCEDURE QRY_SalesForecastGrid_Dispatched(IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN StockCodeID INT, IN UserID INT)
BEGIN
  SELECT v.StockCodeID, v.DepotID, FNC_TrimDate(v.DateRequired) AS DateRequired, SUM(v.QuantityPicked) AS QuantityDispatched
    FROM VW_SalesOrders v JOIN TEMP_Selected t ON t.SelectedID = v.DepotID AND t.UserID = UserID
   WHERE v.OrderStatus >= 2 AND v.QuantityPicked IS NOT NULL AND v.DateRequired BETWEEN DateFrom AND DateTo
     AND (IFNULL(StockCodeID, 0) = 0 OR v.StockCodeID = StockCodeID)
   GROUP BY v.StockCodeID, v.DepotID, FNC_TrimDate(v.DateRequired);
END //

-- The row totals frmSalesForecast shows in its "Forecast Totals" column: the forecast (OrderStatus 1) quantity of
-- each customer and stock code over the range, as UpdateTotals sums it after an edit.
CREATE OR REPLACE PROCEDURE QRY_SalesForecastGrid_ConfirmedTotal(IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN StockCodeID INT, IN UserID INT)
BEGIN
  SELECT v.StockCodeID, v.DepotID, SUM(v.QuantityOrdered) AS QuantityOrdered
    FROM VW_SalesOrders v JOIN TEMP_Selected t ON t.SelectedID = v.DepotID AND t.UserID = UserID
   WHERE v.OrderStatus = 1 AND v.SalesItemID IS NOT NULL AND v.DateRequired BETWEEN DateFrom AND DateTo
     AND (IFNULL(StockCodeID, 0) = 0 OR v.StockCodeID = StockCodeID)
   GROUP BY v.StockCodeID, v.DepotID;
END //

-- frmProvisionalvActual: the ordered quantity of the ticked customers (and their depots) per stock code, depot, day
-- ordered and status (forecast 1, confirmed 2 and closed 3 apart).
CREATE OR REPLACE PROCEDURE QRY_SalesOrdersDay(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT v.StockCodeID, v.StockCode, v.DepotID AS CustomerID, v.CustomerName, FNC_TrimDate(v.OrderDate) AS OrderDate,
         v.OrderStatus, SUM(v.QuantityOrdered) AS TotalOrdered
    FROM VW_SalesOrders v JOIN TEMP_Selected t ON t.SelectedID = v.DepotID AND t.UserID = UserID
   WHERE v.SalesItemID IS NOT NULL AND v.OrderDate BETWEEN DateFrom AND DateTo
   GROUP BY v.StockCodeID, v.StockCode, v.DepotID, v.CustomerName, FNC_TrimDate(v.OrderDate), v.OrderStatus
   ORDER BY FNC_TrimDate(v.OrderDate), v.StockCode, v.CustomerName;
END //

-- frmForecastvActual, demand: the demand forecast (PM_DemandForecast) of the ticked customers per stock code and
-- period (DateRequired is the period's first day), with the part of it the period's supply forecast (current harvest
-- assessments) covers, shared pro rata between all customers' demand when short (as QRY_CustomerAvailability).
-- ByMonth 0 groups by ISO week, 1 by month.
CREATE OR REPLACE PROCEDURE QRY_DemandForecastPeriod(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN ByMonth BOOLEAN)
BEGIN
  SELECT d.StockCodeID, s.StockCode, s.StockCodeGroup, s.StockCodeSubGroup, d.CustomerID, c.CustomerName,
         d.DateRequired, d.TotalQuantity,
         ROUND(LEAST(d.TotalQuantity, IFNULL(sup.Supply, 0) * d.TotalQuantity / NULLIF(tot.Demand, 0)), 0) AS TotalAvailable
    FROM (SELECT f.CustomerID, f.StockCodeID,
                 CAST(IF(ByMonth, DATE_FORMAT(f.DateRequired, '%Y-%m-01'), DATE(f.DateRequired) - INTERVAL WEEKDAY(f.DateRequired) DAY) AS DATE) AS DateRequired,
                 SUM(f.Quantity) AS TotalQuantity
            FROM PM_DemandForecast f
           WHERE f.RecordStatus < 201 AND f.DateRequired >= DateFrom AND f.DateRequired < DATE(DateTo) + INTERVAL 1 DAY
             AND f.CustomerID IN (SELECT x.SelectedID FROM TEMP_Selected x WHERE x.UserID = UserID)
           GROUP BY f.CustomerID, f.StockCodeID, 3) d
    JOIN PM_Customer c ON c.CustomerID = d.CustomerID
    JOIN PM_StockCode s ON s.StockCodeID = d.StockCodeID
    LEFT JOIN (SELECT f.StockCodeID,
                      CAST(IF(ByMonth, DATE_FORMAT(f.DateRequired, '%Y-%m-01'), DATE(f.DateRequired) - INTERVAL WEEKDAY(f.DateRequired) DAY) AS DATE) AS DateRequired,
                      SUM(f.Quantity) AS Demand
                 FROM PM_DemandForecast f WHERE f.RecordStatus < 201 GROUP BY f.StockCodeID, 2) tot
           ON tot.StockCodeID = d.StockCodeID AND tot.DateRequired = d.DateRequired
    LEFT JOIN (SELECT h.StockCodeID,
                      CAST(IF(ByMonth, DATE_FORMAT(h.AssessmentDate, '%Y-%m-01'), DATE(h.AssessmentDate) - INTERVAL WEEKDAY(h.AssessmentDate) DAY) AS DATE) AS DateRequired,
                      SUM(h.TotalAmount) AS Supply
                 FROM VW_FieldHarvestAssessmentDetails h WHERE h.IsCurrent = 1 GROUP BY h.StockCodeID, 2) sup
           ON sup.StockCodeID = d.StockCodeID AND sup.DateRequired = d.DateRequired
   ORDER BY d.DateRequired, s.StockCode, c.CustomerName;
END //

CREATE OR REPLACE PROCEDURE QRY_DemandForecastWeek(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  CALL QRY_DemandForecastPeriod(UserID, DateFrom, DateTo, 0);
END //

CREATE OR REPLACE PROCEDURE QRY_DemandForecastMonth(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  CALL QRY_DemandForecastPeriod(UserID, DateFrom, DateTo, 1);
END //

-- frmForecastvActual, orders: the ordered quantity of the ticked customers' depots per stock code and period of the
-- order date (OrderDate is the period's first day), forecast (OrderStatus 1) apart from confirmed and closed (2, 3,
-- given as 2), with their cost (quantity x unit price) and the average unit price.
CREATE OR REPLACE PROCEDURE QRY_SalesOrdersPeriod(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN ByMonth BOOLEAN)
BEGIN
  SELECT v.StockCodeID, v.StockCode, v.StockCodeGroup, v.StockCodeSubGroup, v.DepotID AS CustomerID, v.CustomerName,
         CAST(IF(ByMonth, DATE_FORMAT(v.OrderDate, '%Y-%m-01'), DATE(v.OrderDate) - INTERVAL WEEKDAY(v.OrderDate) DAY) AS DATE) AS OrderDate,
         IF(v.OrderStatus = 1, 1, 2) AS OrderStatus,
         SUM(v.QuantityOrdered) AS TotalOrdered, SUM(v.QuantityOrdered * IFNULL(v.UnitPrice, 0)) AS TotalCost,
         ROUND(SUM(v.QuantityOrdered * IFNULL(v.UnitPrice, 0)) / NULLIF(SUM(v.QuantityOrdered), 0), 4) AS UnitPrice
    FROM VW_SalesOrders v JOIN TEMP_Selected t ON t.SelectedID = v.DepotID AND t.UserID = UserID
   WHERE v.SalesItemID IS NOT NULL AND v.OrderDate >= DateFrom AND v.OrderDate < DATE(DateTo) + INTERVAL 1 DAY
   GROUP BY v.StockCodeID, v.StockCode, v.StockCodeGroup, v.StockCodeSubGroup, v.DepotID, v.CustomerName, 7, 8
   ORDER BY 7, v.StockCode, v.CustomerName;
END //

CREATE OR REPLACE PROCEDURE QRY_SalesOrdersWeek(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  CALL QRY_SalesOrdersPeriod(UserID, DateFrom, DateTo, 0);
END //

CREATE OR REPLACE PROCEDURE QRY_SalesOrdersMonth(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  CALL QRY_SalesOrdersPeriod(UserID, DateFrom, DateTo, 1);
END //

-- The customer stock lines of one order line (what was dispatched, and what the customer reports): dispatched from
-- the lorries (PM_DispatchItems) when any were loaded against it, else as entered on frmCustomerStock.
CREATE OR REPLACE VIEW VW_CustomerStockLines AS
  SELECT v.SalesOrderID, v.SalesItemID, v.OrderRef, v.OrderDate, v.DateRequired, v.OrderStatus, v.DepotID, v.CustomerID,
         v.CustomerName, v.StockCodeID, v.StockCode, v.Description, v.StockCodeGroup, v.StockCodeSubGroup,
         v.QuantityOrdered, v.UnitPrice, cs.CustomerStockID, cs.CustomerStockStatusID,
         IF(v.QuantityPicked IS NULL, 0, 1) AS HasDispatchData,
         IFNULL(v.QuantityPicked, cs.QuantityDispatched) AS QuantityDispatched,
         IF(v.QuantityPicked IS NULL, cs.ItemsDispatched, v.UnitsPicked) AS ItemsDispatched,
         cs.QuantityAccepted, cs.QuantityRejected, cs.QuantityASTY, cs.QuantityASTYAccepted, cs.QuantityASTYRejected,
         cs.LabourCost, cs.RawMaterialCost, cs.InvoiceNumber, cs.ValueInvoiced, cs.ValueCredited, cs.Comments
    FROM VW_SalesOrders v
    LEFT JOIN PM_CustomerStock cs ON cs.SalesItemID = v.SalesItemID AND cs.RecordStatus < 201
   WHERE v.SalesItemID IS NOT NULL //

-- frmForecastvActual, customer stocks: what the ticked customers' closed orders (OrderStatus 3) dispatched and had
-- accepted, rejected and accepted after re-inspection (ASTY), per stock code and period of the order date, with the
-- value accepted (accepted quantities x unit price).
CREATE OR REPLACE PROCEDURE QRY_DemandForecast_StocksPeriod(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN ByMonth BOOLEAN)
BEGIN
  SELECT l.StockCodeID, l.StockCode, l.StockCodeGroup, l.StockCodeSubGroup, l.DepotID AS CustomerID, l.CustomerName,
         CAST(IF(ByMonth, DATE_FORMAT(l.OrderDate, '%Y-%m-01'), DATE(l.OrderDate) - INTERVAL WEEKDAY(l.OrderDate) DAY) AS DATE) AS OrderDate,
         SUM(l.QuantityDispatched) AS QuantityDispatched, SUM(l.QuantityAccepted) AS QuantityAccepted,
         SUM(l.QuantityRejected) AS Rejected, SUM(l.QuantityASTYAccepted) AS QuantityASTYAccepted,
         SUM((IFNULL(l.QuantityAccepted, 0) + IFNULL(l.QuantityASTYAccepted, 0)) * IFNULL(l.UnitPrice, 0)) AS TotalAcceptedCost
    FROM VW_CustomerStockLines l JOIN TEMP_Selected t ON t.SelectedID = l.DepotID AND t.UserID = UserID
   WHERE l.OrderStatus = 3 AND l.OrderDate >= DateFrom AND l.OrderDate < DATE(DateTo) + INTERVAL 1 DAY
   GROUP BY l.StockCodeID, l.StockCode, l.StockCodeGroup, l.StockCodeSubGroup, l.DepotID, l.CustomerName, 7
   ORDER BY 7, l.StockCode, l.CustomerName;
END //

CREATE OR REPLACE PROCEDURE QRY_DemandForecast_Stocks(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  CALL QRY_DemandForecast_StocksPeriod(UserID, DateFrom, DateTo, 0);
END //

CREATE OR REPLACE PROCEDURE QRY_DemandForecast_Stocks_ByMonth(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  CALL QRY_DemandForecast_StocksPeriod(UserID, DateFrom, DateTo, 1);
END //

-- frmCustomerStock: the lines of the customer's closed orders (OrderStatus 3; CustomerID 0 is every customer,
-- matched as depot or head customer) required in the range, or of one order (SalesOrderID 0 is every order), with
-- one invoice number ('' every one) or only those not yet invoiced. The first six columns are the grid's fixed
-- ones (1 and 2 hidden). Variances: what the customer accounts for (accepted + rejected) less what was sent, and as
-- a percentage of what was sent; ASTY the same on the re-inspected quantity; overall: all accepted less sent.
CREATE OR REPLACE PROCEDURE QRY_CustomerStocks(IN CustomerID INT, IN SalesOrderID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3),
                                               IN InvoiceNumber VARCHAR(50), IN OnlyShowNonInvoicedOrders BOOLEAN)
BEGIN
  SELECT x.DateRequired, x.SalesItemID, x.CustomerStockID, x.Customer, x.StockCode, x.Description, x.OrderRef,
         x.QuantityOrdered, x.QuantityDispatched, x.ItemsDispatched, x.HasDispatchData, x.CustomerStockStatusID,
         x.QuantityAccepted, x.QuantityRejected,
         x.VariantQuantity, ROUND(100 * x.VariantQuantity / NULLIF(x.QuantityDispatched, 0), 1) AS VariantQuantity_PC,
         x.QuantityASTY, x.QuantityASTYAccepted, x.QuantityASTYRejected,
         x.ASTYVariantQuantity, ROUND(100 * x.ASTYVariantQuantity / NULLIF(x.QuantityASTY, 0), 1) AS ASTYVariantQuantity_PC,
         x.OverallVariantQuantity, ROUND(100 * x.OverallVariantQuantity / NULLIF(x.QuantityDispatched, 0), 1) AS OverallVariantQuantity_PC,
         x.LabourCost, x.RawMaterialCost, x.UnitPrice, x.InvoiceValue, x.InvoiceNumber, x.ValueInvoiced, x.ValueCredited,
         x.Comments
    FROM (SELECT l.*, l.CustomerName AS Customer,
                 IFNULL(l.QuantityAccepted, 0) + IFNULL(l.QuantityRejected, 0) - IFNULL(l.QuantityDispatched, 0) AS VariantQuantity,
                 IFNULL(l.QuantityASTYAccepted, 0) + IFNULL(l.QuantityASTYRejected, 0) - IFNULL(l.QuantityASTY, 0) AS ASTYVariantQuantity,
                 IFNULL(l.QuantityAccepted, 0) + IFNULL(l.QuantityASTYAccepted, 0) - IFNULL(l.QuantityDispatched, 0) AS OverallVariantQuantity,
                 (IFNULL(l.QuantityAccepted, 0) + IFNULL(l.QuantityASTYAccepted, 0)) * IFNULL(l.UnitPrice, 0) AS InvoiceValue
            FROM VW_CustomerStockLines l
           WHERE l.OrderStatus = 3 AND l.DateRequired BETWEEN DateFrom AND DateTo
             AND (IFNULL(CustomerID, 0) = 0 OR l.DepotID = CustomerID OR l.CustomerID = CustomerID)
             AND (IFNULL(SalesOrderID, 0) = 0 OR l.SalesOrderID = SalesOrderID)
             AND (IFNULL(InvoiceNumber, '') = '' OR l.InvoiceNumber = InvoiceNumber)
             AND (NOT IFNULL(OnlyShowNonInvoicedOrders, 0) OR IFNULL(l.InvoiceNumber, '') = '')) x
   ORDER BY x.DateRequired, x.Customer, x.StockCode;
END //

-- The invoice numbers of those lines.
CREATE OR REPLACE PROCEDURE QRY_GetInvoiceNumbers(IN CustomerID INT, IN SalesOrderID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT DISTINCT l.InvoiceNumber
    FROM VW_CustomerStockLines l
   WHERE l.OrderStatus = 3 AND IFNULL(l.InvoiceNumber, '') <> ''
     AND l.DateRequired >= DATE(DateFrom) AND l.DateRequired < DATE(DateTo) + INTERVAL 1 DAY
     AND (IFNULL(CustomerID, 0) = 0 OR l.DepotID = CustomerID OR l.CustomerID = CustomerID)
     AND (IFNULL(SalesOrderID, 0) = 0 OR l.SalesOrderID = SalesOrderID)
   ORDER BY l.InvoiceNumber;
END //

-- Keeps the status a customer stock line is leaving (called before the new one is written).
CREATE OR REPLACE PROCEDURE QRY_CustomerStocksHistoryAdd(IN CustomerStockID INT)
BEGIN
  INSERT INTO PM_CustomerStockHistory (CustomerStockID, CustomerStockStatusID)
    SELECT cs.CustomerStockID, cs.CustomerStockStatusID FROM PM_CustomerStock cs
     WHERE cs.CustomerStockID = CustomerStockID AND cs.CustomerStockStatusID IS NOT NULL;
END //

-- The statuses a customer stock line has had, oldest first (three columns, the first hidden).
CREATE OR REPLACE PROCEDURE QRY_CustomerStocksHistory(IN CustomerStockID INT)
BEGIN
  SELECT h.CustomerStockHistoryID, s.CustomerStockStatus, h.Created AS DateChanged
    FROM PM_CustomerStockHistory h LEFT JOIN APP_CustomerStockStatus s ON s.CustomerStockStatusID = h.CustomerStockStatusID
   WHERE h.CustomerStockID = CustomerStockID
   ORDER BY h.Created, h.CustomerStockHistoryID;
END //

-- frmViewDispatch: the lines of a sales order, each with what every lorry took against it (one row per line and
-- lorry; a line no lorry took comes once with no dispatch): quantity of the stock code, units of its unit and the
-- number of pallets.
CREATE OR REPLACE PROCEDURE QRY_SalesOrder_Dispatch(IN SalesOrderID INT)
BEGIN
  SELECT i.SalesItemID, i.StockCodeID, s.StockCode, i.QuantityOrdered, u.UnitName, i.UnitQuantity,
         d.DispatchID, d.GDN, d.ConsignmentNo, d.Haulier, d.LorryReg, d.ETA,
         SUM(IF(bi.StockCodeID = i.StockCodeID, di.Quantity, NULL)) AS QuantityDispatched,
         SUM(IF(bi.StockCodeID = i.UnitStockCodeID, di.Quantity, NULL)) AS UnitsDispatched,
         COUNT(DISTINCT bi.StockBatchID) AS NoPallets
    FROM PM_SalesOrderItems i
    JOIN PM_StockCode s ON s.StockCodeID = i.StockCodeID
    LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
    LEFT JOIN PM_DispatchItems di ON di.SalesItemID = i.SalesItemID AND di.RecordStatus < 201
    LEFT JOIN PM_StockBatchItems bi ON bi.StockItemID = di.StockItemID
    LEFT JOIN PM_Dispatch d ON d.DispatchID = di.DispatchID
   WHERE i.SalesOrderID = SalesOrderID AND i.RecordStatus < 201
   GROUP BY i.SalesItemID, i.StockCodeID, s.StockCode, i.QuantityOrdered, u.UnitName, i.UnitQuantity,
            d.DispatchID, d.GDN, d.ConsignmentNo, d.Haulier, d.LorryReg, d.ETA
   ORDER BY s.StockCode, d.DispatchDate, d.DispatchID;
END //

-- frmPrintSalesOrders: the order lines of the customers in TEMP_Selected (GroupBy 1: head customers, 2: depots),
-- required in the range, of one status (OrderStatus 0: all), grouped under the customer or depot (GroupName).
CREATE OR REPLACE PROCEDURE RPT_SalesOrders(IN UserID INT, IN GroupBy INT, IN OrderStatus INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT IF(GroupBy = 2, v.CustomerName, hc.CustomerName) AS GroupName, hc.CustomerName AS HeadCustomerName,
         v.CustomerName AS DepotName, v.SalesOrderID, v.OrderNo, v.OrderRef, v.OrderDate, v.DateRequired, v.OrderStatus,
         CASE v.OrderStatus WHEN 1 THEN 'Provisional' WHEN 2 THEN 'Confirmed' WHEN 3 THEN 'Closed' ELSE '' END AS OrderStatusText,
         v.StockCode, v.Description, v.QuantityOrdered, v.UnitName, v.UnitQuantity, v.UnitPrice, IFNULL(v.ItemRef, '') AS ItemRef,
         v.QuantityOrdered * IFNULL(v.UnitPrice, 0) AS LineValue
    FROM VW_SalesOrders v
    LEFT JOIN PM_Customer hc ON hc.CustomerID = v.CustomerID
    JOIN TEMP_Selected t ON t.UserID = UserID AND t.SelectedID = IF(GroupBy = 2, v.DepotID, v.CustomerID)
   WHERE v.SalesItemID IS NOT NULL AND v.DateRequired BETWEEN DateFrom AND DateTo
     AND (IFNULL(OrderStatus, 0) = 0 OR v.OrderStatus = OrderStatus)
   ORDER BY GroupName, v.DateRequired, IFNULL(v.ItemRef, ''), v.SalesOrderID, v.StockCode;
END //

DELIMITER ;
