-- 021 Stock Control procedures and functions, named and parameterised as the code calls them (parameters without
-- @). Columns are always qualified: in a MariaDB routine an unqualified name that is also a parameter is the
-- parameter. A parameter the caller leaves out arrives as NULL.
DELIMITER $$

-- ---------- batch lookups ----------
CREATE OR REPLACE PROCEDURE QRY_GoodsIntakeByID(IN GoodsIntakeID INT)
BEGIN
  SELECT g.* FROM PM_GoodsIntake g WHERE g.GoodsIntakeID = GoodsIntakeID;
END$$

-- Current stock (frmCurrentStock, frmAdjustStock): one row per live item of the batches at this user's
-- TEMP_Selected locations, ordered by stock code (the grid's nodes group on column 1, their sums on the
-- hidden column 0, the stock code's ID). StockType: 0 all, else the
-- APP_StockType.StockMainGroup. Closed = 1 adds the batches closed between the two dates.
CREATE OR REPLACE PROCEDURE QRY_Stocks_Current(IN UserID INT, IN StockType INT, IN Closed BOOLEAN,
                                               IN ClosedFromDate DATETIME(3), IN ClosedToDate DATETIME(3))
BEGIN
  SELECT si.StockCodeID, si.DisplayText AS StockCode, si.Barcode, l.LocationName, su.SupplierName,
         qa.QAStatus, si.TotalQuantity, si.UnitName,
         CAST(IF(si.StockTypeID < 10, IFNULL((SELECT SUM(pk.TotalQuantity) FROM VW_StockItems pk
                     WHERE pk.StockBatchID = si.StockBatchID AND pk.StockTypeID = 10), 0), 0) AS SIGNED) AS UnitQuantity,
         si.TotalWeight,
         IFNULL((SELECT SUM(a.Quantity) FROM PM_StockBatchAllocation a
                  WHERE a.StockItemID = si.StockItemID AND a.RecordStatus < 201), 0) AS QuantityAllocated,
         si.DateAdded, si.LastMovement, si.UseByDate
    FROM VW_StockItems si
    JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
    LEFT JOIN APP_StockType st ON st.StockTypeID = si.StockTypeID
    LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN APP_QAStatus qa ON qa.QAStatusID = si.QAStatus
    JOIN PM_StockBatch b ON b.StockBatchID = si.StockBatchID AND b.RecordStatus < 201
   WHERE (IFNULL(StockType, 0) = 0 OR st.StockMainGroup = StockType)
     AND ((si.Closed = 0 AND si.TotalQuantity <> 0)
          OR (IFNULL(Closed, 0) = 1 AND si.Closed = 1
              AND si.DateClosed BETWEEN IFNULL(ClosedFromDate, '1900-01-01') AND IFNULL(ClosedToDate, '9999-12-31')))
   ORDER BY si.DisplayText, si.Barcode, si.StockItemID;
END$$

-- frmAdjustStockMulti: the same for one stock code (0 = all), one row per batch (its primary item, or its first).
CREATE OR REPLACE PROCEDURE QRY_Stocks_Current_StockCode(IN UserID INT, IN StockType INT, IN StockCodeID INT,
                                                         IN Closed BOOLEAN)
BEGIN
  SELECT si.StockBatchID, si.Barcode, si.DisplayText AS StockCode, l.LocationName, su.SupplierName, qa.QAStatus,
         si.TotalQuantity, si.UnitName, si.TotalWeight, si.DateAdded, si.LastMovement, si.UseByDate
    FROM VW_StockItems si
    JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
    LEFT JOIN APP_StockType st ON st.StockTypeID = si.StockTypeID
    LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN APP_QAStatus qa ON qa.QAStatusID = si.QAStatus
    JOIN PM_StockBatch b ON b.StockBatchID = si.StockBatchID AND b.RecordStatus < 201
   WHERE si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f WHERE f.StockBatchID = si.StockBatchID
                             AND f.StockTypeID = (SELECT MIN(g.StockTypeID) FROM VW_StockItems g
                                                   WHERE g.StockBatchID = si.StockBatchID))
     AND (IFNULL(StockType, 0) = 0 OR st.StockMainGroup = StockType)
     AND (IFNULL(StockCodeID, 0) = 0 OR si.StockCodeID = StockCodeID)
     AND (si.Closed = 0 OR IFNULL(Closed, 0) = 1)
     AND (si.TotalQuantity <> 0 OR IFNULL(Closed, 0) = 1)
   ORDER BY si.DisplayText, si.Barcode;
END$$

-- The label details of a batch (frmAdjustStock/Kiosk show them field by field). 008 Trace calls these too.
CREATE PROCEDURE IF NOT EXISTS QRY_Trace_BarcodeLabel(IN Barcode VARCHAR(50))
BEGIN
  SELECT b.Barcode, si.DisplayText AS StockCode, su.SupplierName, l.LocationName, b.DateAdded, qa.QAStatus,
         si.TotalQuantity, si.UnitName, si.TotalWeight, si.UseByDate, b.Closed, b.DateClosed
    FROM PM_StockBatch b
    LEFT JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f
                                                     WHERE f.StockBatchID = b.StockBatchID
                                                       AND f.StockTypeID = (SELECT MIN(g.StockTypeID) FROM VW_StockItems g
                                                                             WHERE g.StockBatchID = b.StockBatchID))
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN PM_Location l ON l.LocationID = b.LocationID
    LEFT JOIN APP_QAStatus qa ON qa.QAStatusID = b.QAStatus
   WHERE b.Barcode = Barcode AND b.RecordStatus < 201
   LIMIT 1;
END$$

CREATE PROCEDURE IF NOT EXISTS QRY_Trace_BarcodeLabelPackage(IN Barcode VARCHAR(50))
BEGIN
  SELECT b.Barcode, si.DisplayText AS StockCode, l.LocationName, b.DateAdded, si.TotalQuantity, si.UnitName,
         b.Closed, b.DateClosed
    FROM PM_StockBatch b
    LEFT JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f
                                                     WHERE f.StockBatchID = b.StockBatchID)
    LEFT JOIN PM_Location l ON l.LocationID = b.LocationID
   WHERE b.Barcode = Barcode AND b.RecordStatus < 201
   LIMIT 1;
END$$

-- The items of a batch to adjust: Original/Total/Adjust quantity then weight, in that order (the grids' edit
-- arithmetic counts on it); Total starts at the current total and Adjust at 0.
CREATE OR REPLACE PROCEDURE QRY_StockBatch_Adjust(IN Barcode VARCHAR(50))
BEGIN
  SELECT si.StockItemID, si.Description, si.StockCodeID AS AdjustStockCodeID, si.StockTypeID, si.DefaultUnitID,
         si.DefaultWeight, si.TotalQuantity AS OriginalQuantity, si.TotalQuantity, CAST(0 AS DECIMAL(18,4)) AS AdjustQuantity,
         si.TotalWeight AS OriginalWeight, si.TotalWeight, CAST(0 AS DECIMAL(18,4)) AS AdjustWeight, si.UseByDate
    FROM PM_StockBatch b JOIN VW_StockItems si ON si.StockBatchID = b.StockBatchID
   WHERE b.Barcode = Barcode AND b.RecordStatus < 201
   ORDER BY si.StockTypeID, si.StockItemID;
END$$

-- The items of a batch whose stock code may be changed; HasAllocation (a bit: the screen tests Not HasAllocation)
-- when any of it is allocated.
CREATE OR REPLACE PROCEDURE QRY_StockBatch_AdjustItems(IN Barcode VARCHAR(50))
BEGIN
  CREATE OR REPLACE TEMPORARY TABLE TMP_AdjustItems (StockItemID INT, Description VARCHAR(300), StockTypeID INT,
    TotalQuantity DECIMAL(18,4), AdjustStockCodeID INT, HasAllocation BOOLEAN);
  INSERT INTO TMP_AdjustItems
    SELECT si.StockItemID, si.Description, si.StockTypeID, si.TotalQuantity, si.StockCodeID,
           EXISTS(SELECT 1 FROM PM_StockBatchAllocation a WHERE a.StockItemID = si.StockItemID AND a.RecordStatus < 201)
      FROM PM_StockBatch b JOIN VW_StockItems si ON si.StockBatchID = b.StockBatchID
     WHERE b.Barcode = Barcode AND b.RecordStatus < 201;
  SELECT t.* FROM TMP_AdjustItems t ORDER BY t.StockTypeID, t.StockItemID;
  DROP TEMPORARY TABLE TMP_AdjustItems;
END$$

-- Changes a stock item's code; the caller records the change when a row was changed.
CREATE OR REPLACE PROCEDURE UP_StockBatch_ItemCode(IN StockItemID INT, IN AdjustStockCodeID INT)
BEGIN
  UPDATE PM_StockBatchItems i SET i.StockCodeID = AdjustStockCodeID, i.Updated = NOW(3)
   WHERE i.StockItemID = StockItemID AND i.StockCodeID <> AdjustStockCodeID AND IFNULL(AdjustStockCodeID, 0) > 0;
END$$

CREATE OR REPLACE PROCEDURE UP_StockBatch_Open(IN StockBatchID INT)
BEGIN
  UPDATE PM_StockBatch b SET b.Closed = 0, b.DateClosed = NULL, b.Updated = NOW(3) WHERE b.StockBatchID = StockBatchID;
END$$

CREATE OR REPLACE PROCEDURE UP_StockBatch_Close(IN StockBatchID INT)
BEGIN
  UPDATE PM_StockBatch b SET b.Closed = 1, b.DateClosed = NOW(3), b.Updated = NOW(3)
   WHERE b.StockBatchID = StockBatchID AND b.Closed = 0;
END$$

-- Arrival QA (clsStockBatch.UpdateQAStatus): batches still in quarantine that a QA action has accepted
-- (QAActionID 4) become checked.
CREATE OR REPLACE PROCEDURE UP_StockBatch_QAArrival()
BEGIN
  UPDATE PM_StockBatch b SET b.QAStatus = 3, b.Updated = NOW(3)
   WHERE b.QAStatus = 1 AND b.RecordStatus < 201
     AND EXISTS (SELECT 1 FROM PM_StockBatchQAAction q
                  WHERE q.StockBatchID = b.StockBatchID AND q.QAActionID = 4 AND q.RecordStatus < 201);
END$$

-- ---------- split and combine ----------
-- A new batch (barcode SPL + its ID) at the original's location with an empty item for each of the original's
-- non-pallet items, and an empty pallet item of StockCodeID_Pallet (when > 0); the screen then moves the
-- quantities across with adjustments.
CREATE OR REPLACE PROCEDURE APP_StockBatch_Split(IN StockBatchID_Original INT, IN UserID INT,
                                                 IN StockCodeID_Pallet INT, INOUT StockBatchID_Split INT)
BEGIN
  DECLARE newID INT;
  SET StockBatchID_Split = NULL;
  IF EXISTS (SELECT 1 FROM PM_StockBatch o WHERE o.StockBatchID = StockBatchID_Original AND o.RecordStatus < 201) THEN
    INSERT INTO PM_StockBatch (LocationID, Barcode, BatchType, QAStatus, UserID)
      SELECT o.LocationID, '', 1, o.QAStatus, IFNULL(UserID, 0) FROM PM_StockBatch o WHERE o.StockBatchID = StockBatchID_Original;
    SET newID = LAST_INSERT_ID();
    UPDATE PM_StockBatch b SET b.Barcode = CONCAT('SPL', LPAD(newID, 9, '0')) WHERE b.StockBatchID = newID;
    INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID, SupplierID, UseByDate)
      SELECT newID, si.StockCodeID, si.SupplierID, si.UseByDate FROM VW_StockItems si
       WHERE si.StockBatchID = StockBatchID_Original AND si.StockTypeID <> 11 ORDER BY si.StockItemID;
    IF IFNULL(StockCodeID_Pallet, 0) > 0 THEN
      INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID) VALUES (newID, StockCodeID_Pallet);
    END IF;
    INSERT INTO PM_StockBatchSource (StockBatchID, SourceBatchID, SourceDate) VALUES (newID, StockBatchID_Original, NOW(3));
    SET StockBatchID_Split = newID;
  END IF;
END$$

-- A combined pallet (barcode COM + its ID, BatchType 3) of the part pallets this user staged in TEMP_Selected:
-- each part pallet is linked as a source and gives up its pallet (StockCombined movement), and the new batch gets
-- one pallet of StockCodeID_Pallet. It stands at the first part pallet's location.
CREATE OR REPLACE PROCEDURE APP_StockBatch_Combine(IN UserID INT, IN StockCodeID_Pallet INT,
                                                   INOUT StockBatchID_Combine INT, IN BatchRef VARCHAR(100),
                                                   IN E_Numeric1 DECIMAL(18,4))
BEGIN
  DECLARE newID, newItem INT;
  SET StockBatchID_Combine = NULL;
  IF EXISTS (SELECT 1 FROM TEMP_Selected t JOIN PM_StockBatch s ON s.StockBatchID = t.SelectedID WHERE t.UserID = UserID) THEN
    INSERT INTO PM_StockBatch (LocationID, Barcode, BatchType, BatchRef, E_Numeric1, QAStatus, UserID)
      SELECT s.LocationID, '', 3, BatchRef, E_Numeric1, s.QAStatus, IFNULL(UserID, 0)
        FROM TEMP_Selected t JOIN PM_StockBatch s ON s.StockBatchID = t.SelectedID
       WHERE t.UserID = UserID ORDER BY s.StockBatchID LIMIT 1;
    SET newID = LAST_INSERT_ID();
    UPDATE PM_StockBatch b SET b.Barcode = CONCAT('COM', LPAD(newID, 9, '0')) WHERE b.StockBatchID = newID;
    INSERT INTO PM_StockBatchSource (StockBatchID, SourceBatchID, SourceDate)
      SELECT DISTINCT newID, t.SelectedID, NOW(3) FROM TEMP_Selected t WHERE t.UserID = UserID;
    INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, MovementSourceID, Quantity, UserID, Comments)
      SELECT si.StockItemID, 9, newID, -1, UserID, 'Combined pallet'
        FROM TEMP_Selected t JOIN VW_StockItems si ON si.StockBatchID = t.SelectedID
       WHERE t.UserID = UserID AND si.StockTypeID = 11 AND si.TotalQuantity > 0;
    IF IFNULL(StockCodeID_Pallet, 0) > 0 THEN
      INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID) VALUES (newID, StockCodeID_Pallet);
      SET newItem = LAST_INSERT_ID();
      INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, MovementSourceID, Quantity, UserID, Comments)
        VALUES (newItem, 9, newID, 1, UserID, 'Combined pallet');
    END IF;
    SET StockBatchID_Combine = newID;
  END IF;
END$$

-- The goods intakes a batch comes from: its own intake (same barcode), the intakes linked to it, and those of its
-- source batches.
CREATE OR REPLACE PROCEDURE APP_StockBatchIntake(IN FilterStockBatchID INT)
BEGIN
  DELETE FROM PM_StockBatchIntake WHERE PM_StockBatchIntake.StockBatchID = FilterStockBatchID;
  INSERT INTO PM_StockBatchIntake (StockBatchID, GoodsIntakeID, SourceDate)
    SELECT FilterStockBatchID, x.GoodsIntakeID, MIN(x.SourceDate) FROM (
        SELECT g.GoodsIntakeID, g.DateArrived AS SourceDate
          FROM PM_StockBatch b JOIN PM_GoodsIntake g ON g.Barcode = b.Barcode
         WHERE b.StockBatchID = FilterStockBatchID
        UNION ALL
        SELECT s.GoodsIntakeID, s.SourceDate FROM PM_StockBatchSource s
         WHERE s.StockBatchID = FilterStockBatchID AND s.GoodsIntakeID IS NOT NULL AND s.RecordStatus < 201
        UNION ALL
        SELECT i.GoodsIntakeID, i.SourceDate FROM PM_StockBatchSource s
          JOIN PM_StockBatchIntake i ON i.StockBatchID = s.SourceBatchID
         WHERE s.StockBatchID = FilterStockBatchID AND s.RecordStatus < 201
        UNION ALL
        SELECT g.GoodsIntakeID, g.DateArrived FROM PM_StockBatchSource s
          JOIN PM_StockBatch sb ON sb.StockBatchID = s.SourceBatchID
          JOIN PM_GoodsIntake g ON g.Barcode = sb.Barcode
         WHERE s.StockBatchID = FilterStockBatchID AND s.RecordStatus < 201) x
     GROUP BY x.GoodsIntakeID;
END$$

-- A combined pallet's QA state from its part pallets: on hold if any is on hold, else the lowest status.
CREATE OR REPLACE PROCEDURE QRY_CombinedPallet_QAStatus(IN StockBatchID INT)
BEGIN
  SELECT MAX(IF(sb.QAStatus = 2, 1, 0)) AS QAHold, MIN(sb.QAStatus) AS QAStatus
    FROM PM_StockBatchSource s JOIN PM_StockBatch sb ON sb.StockBatchID = s.SourceBatchID
   WHERE s.StockBatchID = StockBatchID AND s.RecordStatus < 201
  HAVING COUNT(*) > 0;
END$$

-- The part pallets this user has staged for a new combined pallet.
CREATE OR REPLACE PROCEDURE QRY_CombinedPallet_NewList(IN UserID INT)
BEGIN
  SELECT b.StockBatchID, b.Barcode, si.DisplayText AS StockCode, si.TotalQuantity, b.DateAdded, l.LocationName,
         b.LocationID
    FROM TEMP_Selected t JOIN PM_StockBatch b ON b.StockBatchID = t.SelectedID
    LEFT JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f
                                                     WHERE f.StockBatchID = b.StockBatchID
                                                       AND f.StockTypeID = (SELECT MIN(g.StockTypeID) FROM VW_StockItems g
                                                                             WHERE g.StockBatchID = b.StockBatchID))
    LEFT JOIN PM_Location l ON l.LocationID = b.LocationID
   WHERE t.UserID = UserID
   ORDER BY b.Barcode;
END$$

-- The part pallets of a combined pallet (StockSourceID first: the grid's delete soft-deletes that link).
CREATE OR REPLACE PROCEDURE QRY_CombinedPallet_List(IN StockBatchID INT)
BEGIN
  SELECT s.StockSourceID, sb.Barcode, si.DisplayText AS StockCode, si.TotalQuantity, sb.DateAdded, l.LocationName,
         c.BatchRef, c.E_Numeric1 AS FreightCost, sb.LocationID
    FROM PM_StockBatchSource s
    JOIN PM_StockBatch c ON c.StockBatchID = s.StockBatchID
    JOIN PM_StockBatch sb ON sb.StockBatchID = s.SourceBatchID
    LEFT JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f
                                                     WHERE f.StockBatchID = sb.StockBatchID
                                                       AND f.StockTypeID = (SELECT MIN(g.StockTypeID) FROM VW_StockItems g
                                                                             WHERE g.StockBatchID = sb.StockBatchID))
    LEFT JOIN PM_Location l ON l.LocationID = sb.LocationID
   WHERE s.StockBatchID = StockBatchID AND s.RecordStatus < 201
   ORDER BY sb.Barcode;
END$$

-- ---------- allocation ----------
-- What a batch has allocated to a sales order line or a production job (0 for either = any): the allocated item,
-- its allocated quantity and its current total.
CREATE OR REPLACE PROCEDURE QRY_StockBatch_Allocated(IN StockBatchID INT, IN SalesItemID INT, IN ProductionJobID INT)
BEGIN
  SELECT a.StockItemID, SUM(a.Quantity) AS QuantityAllocated, MAX(si.TotalQuantity) AS TotalQuantity
    FROM PM_StockBatchAllocation a JOIN VW_StockItems si ON si.StockItemID = a.StockItemID
   WHERE si.StockBatchID = StockBatchID AND a.RecordStatus < 201
     AND (IFNULL(SalesItemID, 0) = 0 OR a.SalesItemID = SalesItemID)
     AND (IFNULL(ProductionJobID, 0) = 0 OR a.ProductionJobID = ProductionJobID)
   GROUP BY a.StockItemID
   ORDER BY a.StockItemID
   LIMIT 1;
END$$

-- The lines of a sales order with what is allocated to them. AllocatedStatus: 1 fully allocated, 2 in part, 3 none.
CREATE OR REPLACE PROCEDURE QRY_SalesOrderItem(IN SalesOrderID INT)
BEGIN
  SELECT x.SalesItemID, x.StockCode, x.Quantity, x.QuantityAllocated,
         GREATEST(x.Quantity - x.QuantityAllocated, 0) AS QuantityOutstanding,
         CASE WHEN x.QuantityAllocated >= x.Quantity THEN 1 WHEN x.QuantityAllocated > 0 THEN 2 ELSE 3 END AS AllocatedStatus
    FROM (SELECT i.SalesItemID, CONCAT(IFNULL(s.StockCode, ''), ' - ', IFNULL(s.Description, '')) AS StockCode,
                 IFNULL(i.Quantity, 0) AS Quantity,
                 IFNULL((SELECT SUM(a.Quantity) FROM PM_StockBatchAllocation a
                          WHERE a.SalesItemID = i.SalesItemID AND a.RecordStatus < 201), 0) AS QuantityAllocated
            FROM PM_SalesOrderItems i LEFT JOIN PM_StockCode s ON s.StockCodeID = i.StockCodeID
           WHERE i.SalesOrderID = SalesOrderID AND i.RecordStatus < 201) x
   ORDER BY x.SalesItemID;
END$$

-- The allocations of a sales order line (StockAllocationID first: Delete soft-deletes it).
CREATE OR REPLACE PROCEDURE QRY_SalesOrderItem_Allocation(IN SalesItemID INT)
BEGIN
  SELECT a.StockAllocationID, si.Barcode, si.DisplayText AS StockCode, l.LocationName, a.Quantity, a.NetWeight,
         a.DateAllocated
    FROM PM_StockBatchAllocation a JOIN VW_StockItems si ON si.StockItemID = a.StockItemID
    LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
   WHERE a.SalesItemID = SalesItemID AND a.RecordStatus < 201
   ORDER BY a.StockAllocationID;
END$$

-- Open batches of the line's stock code with stock not yet allocated (QuantityAvailable).
CREATE OR REPLACE PROCEDURE QRY_SalesOrderItem_AvailableStock(IN SalesItemID INT)
BEGIN
  SELECT x.StockItemID, x.Barcode, x.StockCode, x.LocationName, x.QAStatus, x.TotalQuantity,
         x.TotalQuantity - x.Allocated AS QuantityAvailable, x.DateAdded, x.UseByDate
    FROM (SELECT si.StockItemID, si.Barcode, si.DisplayText AS StockCode, l.LocationName, qa.QAStatus,
                 si.TotalQuantity, si.DateAdded, si.UseByDate,
                 IFNULL((SELECT SUM(a.Quantity) FROM PM_StockBatchAllocation a
                          WHERE a.StockItemID = si.StockItemID AND a.RecordStatus < 201), 0) AS Allocated
            FROM PM_SalesOrderItems oi
            JOIN VW_StockItems si ON si.StockCodeID = oi.StockCodeID
            LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
            LEFT JOIN APP_QAStatus qa ON qa.QAStatusID = si.QAStatus
           WHERE oi.SalesItemID = SalesItemID AND si.Closed = 0 AND si.BatchType <> 3) x
   WHERE x.TotalQuantity - x.Allocated > 0
   ORDER BY x.DateAdded, x.Barcode;
END$$

-- ---------- rolling stock ----------
-- Fills this user's TEMP_RollingStock for the TEMP_Selected locations. MovementType: 1 expected in (open
-- consignment lines due in the next ExpectedDays), 2 arrived (goods intake in the last ArrivalDays), 3 stock,
-- 4 stock held (quarantine/on hold), 5 dispatched (last DispatchDays). ViewBy: 1 produce items, 2 packs, 3 pallets.
CREATE OR REPLACE PROCEDURE APP_TEMP_RollingStock(IN UserID INT, IN DateStart DATETIME(3), IN DateEnd DATETIME(3),
                                                  IN ArrivalDays INT, IN ExpectedDays INT, IN DispatchDays INT,
                                                  IN ViewBy INT, IN HideClosedStock INT)
BEGIN
  DECLARE d0 DATE DEFAULT DATE(IFNULL(DateStart, NOW()));
  DELETE FROM TEMP_RollingStock WHERE TEMP_RollingStock.UserID = UserID;

  IF IFNULL(ExpectedDays, 0) > 0 AND IFNULL(ViewBy, 1) = 1 THEN
    INSERT INTO TEMP_RollingStock (UserID, StockCodeID, MovementType, MoveDate, TotalQuantity)
      SELECT UserID, ci.StockCodeID, 1, DATE(ci.DateRequired), SUM(IFNULL(ci.Quantity, 0) - IFNULL(ci.QuantityAccepted, 0))
        FROM PM_ConsignmentItems ci
       WHERE ci.RecordStatus < 201 AND DATE(ci.DateRequired) >= d0
         AND DATE(ci.DateRequired) < DATE_ADD(d0, INTERVAL ExpectedDays DAY)
       GROUP BY ci.StockCodeID, DATE(ci.DateRequired)
      HAVING SUM(IFNULL(ci.Quantity, 0) - IFNULL(ci.QuantityAccepted, 0)) > 0;
  END IF;

  IF IFNULL(ArrivalDays, 0) > 0 THEN
    INSERT INTO TEMP_RollingStock (UserID, StockCodeID, MovementType, MoveDate, TotalQuantity)
      SELECT UserID, si.StockCodeID, 2, DATE(m.MovementDate), SUM(m.Quantity)
        FROM PM_StockBatchMovements m JOIN VW_StockItems si ON si.StockItemID = m.StockItemID
        JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
       WHERE m.RecordStatus < 201 AND m.MovementSource = 1
         AND DATE(m.MovementDate) > DATE_SUB(d0, INTERVAL ArrivalDays DAY) AND DATE(m.MovementDate) <= d0
         AND (IFNULL(HideClosedStock, 0) = 0 OR si.Closed = 0)
         AND CASE IFNULL(ViewBy, 1) WHEN 2 THEN si.StockTypeID = 10 WHEN 3 THEN si.StockTypeID = 11 ELSE si.StockTypeID < 10 END
       GROUP BY si.StockCodeID, DATE(m.MovementDate);
  END IF;

  INSERT INTO TEMP_RollingStock (UserID, StockCodeID, MovementType, MoveDate, TotalQuantity)
    SELECT UserID, si.StockCodeID, IF(si.QAStatus IN (1, 2), 4, 3), d0, SUM(si.TotalQuantity)
      FROM VW_StockItems si JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
     WHERE si.Closed = 0 AND si.TotalQuantity <> 0
       AND CASE IFNULL(ViewBy, 1) WHEN 2 THEN si.StockTypeID = 10 WHEN 3 THEN si.StockTypeID = 11 ELSE si.StockTypeID < 10 END
     GROUP BY si.StockCodeID, IF(si.QAStatus IN (1, 2), 4, 3);

  IF IFNULL(DispatchDays, 0) > 0 THEN
    INSERT INTO TEMP_RollingStock (UserID, StockCodeID, MovementType, MoveDate, TotalQuantity)
      SELECT UserID, si.StockCodeID, 5, DATE(d.DispatchDate), SUM(IFNULL(di.Quantity, 0))
        FROM PM_DispatchItems di JOIN PM_Dispatch d ON d.DispatchID = di.DispatchID
        JOIN VW_StockItems si ON si.StockItemID = di.StockItemID
        JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
       WHERE di.RecordStatus < 201 AND d.RecordStatus < 201
         AND DATE(d.DispatchDate) > DATE_SUB(d0, INTERVAL DispatchDays DAY) AND DATE(d.DispatchDate) <= d0
         AND CASE IFNULL(ViewBy, 1) WHEN 2 THEN si.StockTypeID = 10 WHEN 3 THEN si.StockTypeID = 11 ELSE si.StockTypeID < 10 END
       GROUP BY si.StockCodeID, DATE(d.DispatchDate);
  END IF;
END$$

CREATE OR REPLACE PROCEDURE QRY_TEMP_RollingStock(IN UserID INT)
BEGIN
  SELECT r.StockCodeID, s.StockCode, s.Description, r.MovementType, r.MoveDate, r.TotalQuantity
    FROM TEMP_RollingStock r JOIN PM_StockCode s ON s.StockCodeID = r.StockCodeID
   WHERE r.UserID = UserID
   ORDER BY s.StockCode, r.MovementType, r.MoveDate;
END$$

-- The batches (or consignment lines) behind one rolling stock cell; Type as APP_TEMP_RollingStock's MovementType.
CREATE OR REPLACE PROCEDURE QRY_RollingStockDetail(IN StockCodeID INT, IN `Date` DATETIME(3), IN UserID INT, IN `Type` INT)
BEGIN
  IF `Type` = 1 THEN
    SELECT c.ConsignmentNo AS Barcode, su.SupplierName, ci.DateRequired AS MovementDate,
           IFNULL(ci.Quantity, 0) - IFNULL(ci.QuantityAccepted, 0) AS Quantity
      FROM PM_ConsignmentItems ci JOIN PM_Consignment c ON c.ConsignmentID = ci.ConsignmentID
      LEFT JOIN PM_Supplier su ON su.SupplierID = c.SupplierID
     WHERE ci.StockCodeID = StockCodeID AND ci.RecordStatus < 201 AND DATE(ci.DateRequired) = DATE(`Date`);
  ELSEIF `Type` IN (2, 5) THEN
    SELECT si.Barcode, su.SupplierName, l.LocationName, m.MovementDate, m.Quantity, m.NetWeight
      FROM PM_StockBatchMovements m JOIN VW_StockItems si ON si.StockItemID = m.StockItemID
      JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
      LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
      LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
     WHERE si.StockCodeID = StockCodeID AND m.RecordStatus < 201 AND DATE(m.MovementDate) = DATE(`Date`)
       AND m.MovementSource = IF(`Type` = 2, 1, 12)
     ORDER BY m.MovementDate;
  ELSE
    SELECT si.Barcode, su.SupplierName, l.LocationName, qa.QAStatus, si.DateAdded, si.TotalQuantity, si.TotalWeight,
           si.UseByDate
      FROM VW_StockItems si JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
      LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
      LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
      LEFT JOIN APP_QAStatus qa ON qa.QAStatusID = si.QAStatus
     WHERE si.StockCodeID = StockCodeID AND si.Closed = 0 AND si.TotalQuantity <> 0
       AND IF(si.QAStatus IN (1, 2), 4, 3) = IFNULL(`Type`, 3)
     ORDER BY si.DateAdded;
  END IF;
END$$

-- ---------- reports ----------
-- Current stock per location and stock code, at this user's TEMP_Selected locations, of the stock types in
-- TEMP_SelectedNodes.
CREATE OR REPLACE PROCEDURE RPT_StockCurrentSummary(IN UserID INT)
BEGIN
  SELECT l.LocationName, si.StockCode, REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         st.StockTypeDescription AS StockType, COUNT(DISTINCT si.StockBatchID) AS Batches,
         SUM(si.TotalQuantity) AS TotalQuantity, si.UnitName, SUM(si.TotalWeight) AS TotalWeight
    FROM VW_StockItems si
    JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
    JOIN TEMP_SelectedNodes tn ON tn.UserID = UserID AND tn.SelectedID = si.StockTypeID
    LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
    LEFT JOIN APP_StockType st ON st.StockTypeID = si.StockTypeID
   WHERE si.Closed = 0 AND si.TotalQuantity <> 0
   GROUP BY l.LocationName, si.StockCode, si.Description, st.StockTypeDescription, si.UnitName
   ORDER BY l.LocationName, si.StockCode;
END$$

CREATE OR REPLACE PROCEDURE RPT_StockCurrentDetail(IN UserID INT)
BEGIN
  SELECT l.LocationName, si.StockCode, REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         si.Barcode, su.SupplierName, si.DateAdded, si.UseByDate, qa.QAStatus, si.TotalQuantity, si.UnitName,
         si.TotalWeight
    FROM VW_StockItems si
    JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
    JOIN TEMP_SelectedNodes tn ON tn.UserID = UserID AND tn.SelectedID = si.StockTypeID
    LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN APP_QAStatus qa ON qa.QAStatusID = si.QAStatus
   WHERE si.Closed = 0 AND si.TotalQuantity <> 0
   ORDER BY l.LocationName, si.StockCode, si.Barcode;
END$$

-- The dispatch note of the dispatches in this user's TEMP_Selected: one row per dispatched line.
CREATE OR REPLACE PROCEDURE RPT_Dispatch(IN UserID INT)
BEGIN
  SELECT d.DispatchID, d.GDN, d.DispatchDate, d.VehicleReg, d.CustomerID, c.CustomerName,
         CONCAT_WS(', ', NULLIF(IFNULL(c.DelAddress1, c.Address1), ''), NULLIF(IFNULL(c.DelAddress2, c.Address2), ''),
                   NULLIF(IFNULL(c.DelAddress3, c.Address3), ''), NULLIF(IFNULL(c.DelPostcode, c.Postcode), '')) AS DeliveryAddress,
         o.OrderRef, si.Barcode, si.StockCode,
         REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         di.Quantity, si.UnitName, di.NetWeight
    FROM TEMP_Selected t
    JOIN PM_Dispatch d ON d.DispatchID = t.SelectedID
    JOIN PM_DispatchItems di ON di.DispatchID = d.DispatchID AND di.RecordStatus < 201
    JOIN VW_StockItems si ON si.StockItemID = di.StockItemID
    LEFT JOIN PM_Customer c ON c.CustomerID = d.CustomerID
    LEFT JOIN PM_SalesOrderItems oi ON oi.SalesItemID = di.SalesItemID
    LEFT JOIN PM_SalesOrder o ON o.SalesOrderID = oi.SalesOrderID
   WHERE t.UserID = UserID AND si.StockTypeID < 10
   ORDER BY d.DispatchID, o.OrderRef, si.Barcode;
END$$

-- The packaging (packs and pallets) sent on each of those dispatches.
CREATE OR REPLACE PROCEDURE RPT_Dispatch_Packaging(IN UserID INT)
BEGIN
  SELECT d.DispatchID, si.StockCode, REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         SUM(di.Quantity) AS Quantity
    FROM TEMP_Selected t
    JOIN PM_Dispatch d ON d.DispatchID = t.SelectedID
    JOIN PM_DispatchItems di ON di.DispatchID = d.DispatchID AND di.RecordStatus < 201
    JOIN VW_StockItems si ON si.StockItemID = di.StockItemID
   WHERE t.UserID = UserID AND si.StockTypeID >= 10
   GROUP BY d.DispatchID, si.StockCode, si.Description
   ORDER BY d.DispatchID, si.StockCode;
END$$

-- The packaging each of those dispatches' customers holds: all packaging dispatched to them plus packaging issued
-- to them (ToCustomer movements, negative out of stock).
CREATE OR REPLACE PROCEDURE RPT_Dispatch_Packaging_Customer(IN UserID INT)
BEGIN
  SELECT x.CustomerID, s.StockCode, s.Description, SUM(x.Quantity) AS Quantity
    FROM (SELECT d.CustomerID, si.StockCodeID, di.Quantity
            FROM PM_Dispatch d JOIN PM_DispatchItems di ON di.DispatchID = d.DispatchID AND di.RecordStatus < 201
            JOIN VW_StockItems si ON si.StockItemID = di.StockItemID
           WHERE d.RecordStatus < 201 AND si.StockTypeID >= 10
             AND d.CustomerID IN (SELECT d2.CustomerID FROM TEMP_Selected t JOIN PM_Dispatch d2 ON d2.DispatchID = t.SelectedID
                                   WHERE t.UserID = UserID)
          UNION ALL
          SELECT m.MovementSourceID, si.StockCodeID, -m.Quantity
            FROM PM_StockBatchMovements m JOIN VW_StockItems si ON si.StockItemID = m.StockItemID
           WHERE m.RecordStatus < 201 AND m.MovementSource = 113
             AND m.MovementSourceID IN (SELECT d2.CustomerID FROM TEMP_Selected t JOIN PM_Dispatch d2 ON d2.DispatchID = t.SelectedID
                                         WHERE t.UserID = UserID)) x
    JOIN PM_StockCode s ON s.StockCodeID = x.StockCodeID
   GROUP BY x.CustomerID, s.StockCode, s.Description
   ORDER BY x.CustomerID, s.StockCode;
END$$

-- Stock movements between the dates of the movement types in this user's TEMP_Selected (or, for the transfer
-- report, the transfers from or to the locations there); Location 0 = any location.
CREATE OR REPLACE PROCEDURE RPT_StockMovementReport(IN ShowClosedStocks BOOLEAN, IN UserID INT, IN DateFrom DATETIME(3),
                                                    IN DateTo DATETIME(3), IN Location INT, IN StockTransferReport BOOLEAN)
BEGIN
  IF IFNULL(StockTransferReport, 0) = 0 THEN
    SELECT ms.Movement, m.MovementDate, si.Barcode, si.StockCode,
           REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description, l.LocationName,
           m.Quantity, m.NetWeight, m.MovementRef, m.Comments, u.UserName,
           0 AS StockTransferReport, DateFrom AS DateFrom, DateTo AS DateTo
      FROM PM_StockBatchMovements m
      JOIN TEMP_Selected t ON t.UserID = UserID AND t.SelectedID = m.MovementSource
      JOIN VW_StockItems si ON si.StockItemID = m.StockItemID
      LEFT JOIN APP_MovementSources ms ON ms.MovementTypeID = m.MovementSource
      LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
      LEFT JOIN PM_User u ON u.UserID = m.UserID
     WHERE m.RecordStatus < 201 AND m.MovementDate BETWEEN DateFrom AND DateTo
       AND (IFNULL(Location, 0) <= 0 OR si.LocationID = Location)
       AND (IFNULL(ShowClosedStocks, 0) = 1 OR si.Closed = 0)
     ORDER BY ms.Movement, m.MovementDate, si.Barcode;
  ELSE
    SELECT CONCAT(IFNULL(lf.LocationName, ''), ' > ', IFNULL(lt.LocationName, '')) AS Movement,
           tr.TransferDate AS MovementDate, sb.Barcode, si.StockCode,
           REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
           lt.LocationName, tr.QuantityTransferred AS Quantity, si.TotalWeight AS NetWeight, NULL AS MovementRef,
           tr.Comments, NULL AS UserName, 1 AS StockTransferReport, DateFrom AS DateFrom, DateTo AS DateTo
      FROM PM_StockBatchTransfer tr
      JOIN PM_StockBatch sb ON sb.StockBatchID = IFNULL(tr.SplitStockBatchID, tr.StockBatchID)
      LEFT JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f
                                                       WHERE f.StockBatchID = sb.StockBatchID
                                                         AND f.StockTypeID = (SELECT MIN(g.StockTypeID) FROM VW_StockItems g
                                                                               WHERE g.StockBatchID = sb.StockBatchID))
      LEFT JOIN PM_Location lf ON lf.LocationID = tr.SourceLocationID
      LEFT JOIN PM_Location lt ON lt.LocationID = tr.DestinationLocationID
     WHERE tr.RecordStatus < 201 AND tr.TransferDate BETWEEN DateFrom AND DateTo
       AND (tr.SourceLocationID IN (SELECT t.SelectedID FROM TEMP_Selected t WHERE t.UserID = UserID)
            OR tr.DestinationLocationID IN (SELECT t.SelectedID FROM TEMP_Selected t WHERE t.UserID = UserID))
       AND (IFNULL(Location, 0) <= 0 OR tr.SourceLocationID = Location OR tr.DestinationLocationID = Location)
       AND (IFNULL(ShowClosedStocks, 0) = 1 OR sb.Closed = 0)
     ORDER BY tr.TransferDate, sb.Barcode;
  END IF;
END$$

-- A combined pallet's label: its header and one line per part pallet's primary item.
CREATE OR REPLACE PROCEDURE RPT_CombinedLabel(IN StockBatchID INT)
BEGIN
  SELECT c.Barcode, c.BatchRef, c.DateAdded, l.LocationName,
         (SELECT MIN(p.DisplayText) FROM VW_StockItems p WHERE p.StockBatchID = c.StockBatchID AND p.StockTypeID = 11) AS PalletType,
         sb.Barcode AS SourceBarcode, si.StockCode,
         REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         si.TotalQuantity AS Quantity, si.TotalWeight AS NetWeight
    FROM PM_StockBatch c
    JOIN PM_StockBatchSource s ON s.StockBatchID = c.StockBatchID AND s.RecordStatus < 201
    JOIN PM_StockBatch sb ON sb.StockBatchID = s.SourceBatchID
    JOIN VW_StockItems si ON si.StockBatchID = sb.StockBatchID AND si.StockTypeID < 10
    LEFT JOIN PM_Location l ON l.LocationID = c.LocationID
   WHERE c.StockBatchID = StockBatchID
   ORDER BY sb.Barcode, si.StockItemID;
END$$

-- A batch label (the label screens), one row per copy. The quantity is the dispatch item's when DispatchItemID > 0,
-- else the stock now (InStock) or what was booked in (the first movement's).
CREATE OR REPLACE PROCEDURE RPT_StockLabel(IN Barcode VARCHAR(50), IN DispatchItemID INT, IN InStock BOOLEAN, IN Copies INT)
BEGIN
  DECLARE n INT DEFAULT GREATEST(IFNULL(Copies, 1), 1);
  SELECT b.Barcode, si.StockCode, REPLACE(si.Description, CONCAT(IFNULL(si.StockCode, ''), ': '), '') AS Description,
         su.SupplierName, l.LocationName, b.DateAdded, si.UseByDate, si.UnitName,
         CASE WHEN IFNULL(DispatchItemID, 0) > 0 THEN (SELECT di.Quantity FROM PM_DispatchItems di WHERE di.DispatchItemID = DispatchItemID)
              WHEN IFNULL(InStock, 1) = 1 THEN si.TotalQuantity
              ELSE (SELECT m.Quantity FROM PM_StockBatchMovements m WHERE m.StockItemID = si.StockItemID AND m.RecordStatus < 201
                     ORDER BY m.StockMovementID LIMIT 1) END AS Quantity,
         CASE WHEN IFNULL(DispatchItemID, 0) > 0 THEN (SELECT di.NetWeight FROM PM_DispatchItems di WHERE di.DispatchItemID = DispatchItemID)
              WHEN IFNULL(InStock, 1) = 1 THEN si.TotalWeight
              ELSE (SELECT m.NetWeight FROM PM_StockBatchMovements m WHERE m.StockItemID = si.StockItemID AND m.RecordStatus < 201
                     ORDER BY m.StockMovementID LIMIT 1) END AS NetWeight,
         seq.n AS CopyNo
    FROM PM_StockBatch b
    JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f
                                                WHERE f.StockBatchID = b.StockBatchID
                                                  AND f.StockTypeID = (SELECT MIN(g.StockTypeID) FROM VW_StockItems g
                                                                        WHERE g.StockBatchID = b.StockBatchID))
    JOIN (WITH RECURSIVE c (n) AS (SELECT 1 UNION ALL SELECT c.n + 1 FROM c WHERE c.n < 99) SELECT c.n FROM c) seq
      ON seq.n <= n
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN PM_Location l ON l.LocationID = b.LocationID
   WHERE b.Barcode = Barcode AND b.RecordStatus < 201
   ORDER BY seq.n;
END$$

DELIMITER ;
