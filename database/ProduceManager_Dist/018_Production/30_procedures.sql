-- 018 Production: the procedures the production screens call (parameters as the code names them, without @; a
-- parameter the code leaves out arrives as NULL). Column names are always qualified, since a bare name would be
-- read as the parameter of the same name.
DELIMITER //

-- Trace date codes (PM_TraceDateCodes: TraceCode = last digit of the year + day of the year, e.g. 2026-03-05 ->
-- '6064'). 017 fills the harvest dates; production adds the days its job lines start. Both branches are here, as
-- the procedure is one (this file loads after 017's).
CREATE OR REPLACE PROCEDURE APP_FillTraceDateCodes(IN FillHarvestAllocation INT, IN FillProduction INT)
BEGIN
  IF IFNULL(FillHarvestAllocation, 0) = 1 THEN
    INSERT INTO PM_TraceDateCodes (TraceCode, TraceDate, RecordStatus)
    SELECT CONCAT(RIGHT(YEAR(x.d), 1), LPAD(DAYOFYEAR(x.d), 3, '0')), x.d, 1
      FROM (SELECT DISTINCT CAST(DATE(a.HarvestDate) AS DATETIME) AS d FROM PM_HarvestAllocation a
             WHERE a.RecordStatus < 201 AND a.HarvestDate IS NOT NULL) x
     WHERE NOT EXISTS (SELECT 1 FROM PM_TraceDateCodes t WHERE t.TraceDate = x.d AND t.RecordStatus < 201);
  END IF;
  IF IFNULL(FillProduction, 0) = 1 THEN
    INSERT INTO PM_TraceDateCodes (TraceCode, TraceDate, RecordStatus)
    SELECT CONCAT(RIGHT(YEAR(x.d), 1), LPAD(DAYOFYEAR(x.d), 3, '0')), x.d, 1
      FROM (SELECT DISTINCT CAST(DATE(l.StartTime) AS DATETIME) AS d FROM PM_ProductionJobLine l
             WHERE l.RecordStatus < 201 AND l.StartTime IS NOT NULL
            UNION
            SELECT DISTINCT CAST(DATE(j.StartTime) AS DATETIME) FROM PM_ProductionJob j
             WHERE j.RecordStatus < 201 AND j.StartTime IS NOT NULL) x
     WHERE NOT EXISTS (SELECT 1 FROM PM_TraceDateCodes t WHERE t.TraceDate = x.d AND t.RecordStatus < 201);
  END IF;
END//

-- Copies a job (header and live lines, the lines planned again) for the user. The last statement stamps the new
-- job, so the row count the caller reads is 1 when a job was copied and 0 when there was none to copy.
CREATE OR REPLACE PROCEDURE APP_CopyProductionJob(IN UserID INT, IN ProductionJobID INT)
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  DECLARE vJob INT DEFAULT ProductionJobID;
  DECLARE vNew INT DEFAULT NULL;
  INSERT INTO PM_ProductionJob (JobRef, LocationID, CustomerID, StockCodeID, Quantity, Packout, StartTime, FinishTime,
                                DepotDate, DUDate, UserGroupID, JobStatus, Priority, Comments, UserID, RecordStatus)
  SELECT j.JobRef, j.LocationID, j.CustomerID, j.StockCodeID, j.Quantity, j.Packout, j.StartTime, j.FinishTime,
         j.DepotDate, j.DUDate, j.UserGroupID, j.JobStatus, j.Priority, j.Comments, vUser, j.RecordStatus
    FROM PM_ProductionJob j WHERE j.ProductionJobID = vJob AND j.RecordStatus < 201;
  IF ROW_COUNT() > 0 THEN
    SET vNew = LAST_INSERT_ID();
    INSERT INTO PM_ProductionJobLine (ProductionJobID, LocationID, StockCodeID, ItemRef, Quantity, UnitStockCodeID,
                                      UnitQuantity, Packout, DUDate, StartTime, FinishTime, Comments, Status, UserID)
    SELECT vNew, l.LocationID, l.StockCodeID, l.ItemRef, l.Quantity, l.UnitStockCodeID, l.UnitQuantity, l.Packout,
           l.DUDate, l.StartTime, l.FinishTime, l.Comments, 1, vUser
      FROM PM_ProductionJobLine l WHERE l.ProductionJobID = vJob AND l.RecordStatus < 201;
  END IF;
  UPDATE PM_ProductionJob SET Updated = NOW(3) WHERE ProductionJobID = vNew;
END//

-- The products a job line can make (StockCodeID, DisplayText): stock codes shown in production, for any customer
-- or the job's customer (only the customer's own with ShowOnlyCustomerSpecific); with the job's raw stock code
-- given, those made from it (PM_StockCodeMix) or with no mix at all.
CREATE OR REPLACE PROCEDURE QRY_ProductionStockCodes(IN StockCodeID INT, IN CustomerID INT, IN ShowOnlyCustomerSpecific BOOLEAN)
BEGIN
  SELECT s.StockCodeID, s.DisplayText, s.DisplayTextUnit FROM VW_StockCode s
   WHERE s.ShowInProduction = 1 AND s.StockTypeID <= 4
     AND (IFNULL(ShowOnlyCustomerSpecific, 0) = 0 OR s.CustomerID = CustomerID)
     AND (s.CustomerID IS NULL OR CustomerID IS NULL OR s.CustomerID = CustomerID)
     AND (StockCodeID IS NULL OR s.StockCodeID = StockCodeID
          OR EXISTS (SELECT 1 FROM PM_StockCodeMix m WHERE m.ParentStockCodeID = s.StockCodeID
                        AND m.StockCodeID = StockCodeID AND m.RecordStatus < 201)
          OR NOT EXISTS (SELECT 1 FROM PM_StockCodeMix m WHERE m.ParentStockCodeID = s.StockCodeID AND m.RecordStatus < 201))
   ORDER BY s.DisplayText;
END//

-- Jobs open at a site (frmProductionIn): live jobs of the site, or with a line on a production line under it, that
-- still have a line not closed (or no lines yet). DisplayAs "JobRef (ProductionNo)", Description the raw stock code.
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_Current(IN LocationID INT)
BEGIN
  SELECT j.ProductionJobID, CONCAT(IFNULL(j.JobRef, ''), ' (', j.ProductionNo, ')') AS DisplayAs, j.Description
    FROM VW_ProductionJob j
   WHERE (j.LocationID = LocationID
          OR EXISTS (SELECT 1 FROM PM_ProductionJobLine l JOIN FNC_GetTopLocationID t ON t.LocationID = l.LocationID
                      JOIN FNC_GetTopLocationID t2 ON t2.TopLocationID = t.TopLocationID
                      WHERE l.ProductionJobID = j.ProductionJobID AND l.RecordStatus < 201 AND t2.LocationID = LocationID))
     AND (EXISTS (SELECT 1 FROM PM_ProductionJobLine l WHERE l.ProductionJobID = j.ProductionJobID
                   AND l.RecordStatus < 201 AND l.Status < 5)
          OR NOT EXISTS (SELECT 1 FROM PM_ProductionJobLine l WHERE l.ProductionJobID = j.ProductionJobID AND l.RecordStatus < 201))
   ORDER BY j.StartTime DESC, j.ProductionJobID DESC;
END//

-- The stock batches that can be booked into production: open batches (live, not closed, produce in stock) at a
-- location, one row per batch with its produce item: Barcode, PalletNo (the batch reference or number), the stock
-- code, the supplier, the harvest (first movement) date, the quantity left and its unit.
CREATE OR REPLACE PROCEDURE QRY_ProductionStockList(IN LocationID INT, IN StockCodeID INT, IN ProductionJobID INT,
                                                    IN AllocatedOnly BOOLEAN, IN CertifiedOnly BOOLEAN)
BEGIN
  SELECT si.StockBatchID, si.Barcode, IFNULL(b.BatchRef, si.StockBatchID) AS PalletNo, si.Description,
         IFNULL(su.SupplierName, '') AS SupplierName, DATE(si.FirstMovement) AS HarvestDate,
         si.TotalQuantity, IFNULL(si.UnitName, '') AS UnitName
    FROM VW_StockItems si
    JOIN PM_StockBatch b ON b.StockBatchID = si.StockBatchID
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
   WHERE b.RecordStatus < 201 AND si.Closed = 0 AND si.StockTypeID <= 4 AND si.TotalQuantity > 0
     AND (LocationID IS NULL OR si.LocationID IN
            (SELECT t2.LocationID FROM FNC_GetTopLocationID t JOIN FNC_GetTopLocationID t2 ON t2.TopLocationID = t.TopLocationID
              WHERE t.LocationID = LocationID))
     AND (StockCodeID IS NULL OR si.StockCodeID = StockCodeID)
     AND (IFNULL(AllocatedOnly, 0) = 0 OR EXISTS (SELECT 1 FROM PM_StockBatchAllocation a JOIN PM_StockBatchItems ai ON ai.StockItemID = a.StockItemID
                                                  WHERE ai.StockBatchID = si.StockBatchID AND a.ProductionJobID = ProductionJobID
                                                    AND a.RecordStatus < 201))
     AND (IFNULL(CertifiedOnly, 0) = 0 OR NOT EXISTS
            (SELECT 1 FROM PM_ProductionJobCertificate c WHERE c.ProductionJobID = ProductionJobID AND c.RecordStatus < 201
                AND NOT EXISTS (SELECT 1 FROM PM_SupplierCertificate sc WHERE sc.SupplierID = si.SupplierID
                                   AND sc.CertificateID = c.CertificateID AND sc.RecordStatus < 201
                                   AND (sc.EndDate IS NULL OR sc.EndDate >= CURDATE()))))
   ORDER BY si.Barcode;
END//

CREATE OR REPLACE PROCEDURE QRY_Production_AvailableStock(IN LocationID INT)
BEGIN
  CALL QRY_ProductionStockList(IFNULL(LocationID, 0), NULL, NULL, 0, 0);
END//

-- A job's stock: batches at the job's site of the job's raw stock code (any produce when the job names none).
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_AvailableStock(IN ProductionJobID INT)
BEGIN
  DECLARE vLoc INT; DECLARE vCode INT;
  SELECT j.LocationID, j.StockCodeID INTO vLoc, vCode FROM PM_ProductionJob j WHERE j.ProductionJobID = ProductionJobID;
  CALL QRY_ProductionStockList(vLoc, vCode, ProductionJobID, 0, 0);
END//

-- Batches allocated to the job (PM_StockBatchAllocation.ProductionJobID), wherever they are.
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_AvailableAllocated(IN ProductionJobID INT)
BEGIN
  CALL QRY_ProductionStockList(NULL, NULL, ProductionJobID, 1, 0);
END//

-- The job's stock whose supplier holds every certificate the job asks for (current on today).
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_AvailableStockWitchCertificate(IN ProductionJobID INT)
BEGIN
  DECLARE vLoc INT; DECLARE vCode INT;
  SELECT j.LocationID, j.StockCodeID INTO vLoc, vCode FROM PM_ProductionJob j WHERE j.ProductionJobID = ProductionJobID;
  CALL QRY_ProductionStockList(vLoc, vCode, ProductionJobID, 0, 1);
END//

-- A row when a scanned batch may go into the job: its produce is the job's raw stock code (any, when the job
-- names none).
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_CheckStockBatch(IN ProductionJobID INT, IN StockBatchID INT)
BEGIN
  SELECT i.StockItemID, i.StockCodeID FROM PM_StockBatchItems i
    JOIN PM_StockCode s ON s.StockCodeID = i.StockCodeID
    JOIN PM_ProductionJob j ON j.ProductionJobID = ProductionJobID
   WHERE i.StockBatchID = StockBatchID AND i.RecordStatus < 201 AND s.StockTypeID <= 4
     AND (j.StockCodeID IS NULL OR j.StockCodeID = i.StockCodeID);
END//

-- A row when the batch's supplier holds every certificate the job asks for.
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_CheckStockBatchCertificate(IN ProductionJobID INT, IN StockBatchID INT)
BEGIN
  SELECT i.StockItemID, i.SupplierID FROM PM_StockBatchItems i
    JOIN PM_StockCode s ON s.StockCodeID = i.StockCodeID
   WHERE i.StockBatchID = StockBatchID AND i.RecordStatus < 201 AND s.StockTypeID <= 4
     AND NOT EXISTS (SELECT 1 FROM PM_ProductionJobCertificate c WHERE c.ProductionJobID = ProductionJobID AND c.RecordStatus < 201
                        AND NOT EXISTS (SELECT 1 FROM PM_SupplierCertificate sc WHERE sc.SupplierID = i.SupplierID
                                           AND sc.CertificateID = c.CertificateID AND sc.RecordStatus < 201
                                           AND (sc.EndDate IS NULL OR sc.EndDate >= CURDATE())));
END//

-- The production lines stock can be booked onto (LocationID, LocationName): the job's lines, or with no job every
-- production line under the site.
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_InputLines(IN LocationID INT, IN ProductionJobID INT)
BEGIN
  IF IFNULL(ProductionJobID, 0) > 0 THEN
    SELECT DISTINCT l.LocationID, loc.LocationName FROM PM_ProductionJobLine l JOIN PM_Location loc ON loc.LocationID = l.LocationID
     WHERE l.ProductionJobID = ProductionJobID AND l.RecordStatus < 201 ORDER BY loc.LocationName;
  ELSE
    SELECT DISTINCT loc.LocationID, loc.LocationName FROM VW_Location loc
      JOIN FNC_GetTopLocationID t ON t.LocationID = loc.LocationID
      JOIN FNC_GetTopLocationID t2 ON t2.TopLocationID = t.TopLocationID
     WHERE loc.ProductionLine = 1 AND t2.LocationID = LocationID ORDER BY loc.LocationName;
  END IF;
END//

-- Stock booked into production at a site (the job's, or with no job the last 7 days'): the input first (its ID is
-- what a delete removes), then the batch, item, barcode, stock code, quantity, weight, line, job and date.
CREATE OR REPLACE PROCEDURE QRY_Production_PreviousIntake(IN LocationID INT, IN ProductionJobID INT)
BEGIN
  SELECT pi.ProductionInputID, si.StockBatchID, si.StockItemID, si.Barcode, si.Description, pi.Quantity, pi.NetWeight,
         loc.LocationName AS ProductionLine, j.JobRef, pi.DateIn
    FROM PM_ProductionJobInput pi
    JOIN VW_StockItems si ON si.StockItemID = pi.StockItemID
    LEFT JOIN PM_Location loc ON loc.LocationID = pi.LocationID
    LEFT JOIN PM_ProductionJob j ON j.ProductionJobID = pi.ProductionJobID
   WHERE pi.RecordStatus < 201
     AND (pi.SourceLocationID = LocationID OR pi.LocationID = LocationID)
     AND ((ProductionJobID IS NULL AND pi.DateIn >= CURDATE() - INTERVAL 7 DAY) OR pi.ProductionJobID = ProductionJobID)
   ORDER BY pi.DateIn DESC, pi.ProductionInputID DESC;
END//

-- Undoes a booking into production: the input and its stock movement (MovementSource 4) are deleted, so the stock
-- returns to the batch, which is opened again.
CREATE OR REPLACE PROCEDURE UP_RemoveIntoProduction(IN StockBatchID INT, IN ProductionInputID INT)
BEGIN
  UPDATE PM_StockBatchMovements m SET m.RecordStatus = 201, m.Updated = NOW(3)
   WHERE m.MovementSource = 4 AND m.MovementSourceID = ProductionInputID AND m.RecordStatus < 201;
  UPDATE PM_ProductionJobInput pi SET pi.RecordStatus = 201, pi.Updated = NOW(3)
   WHERE pi.ProductionInputID = ProductionInputID;
  UPDATE PM_StockBatch b SET b.Closed = 0, b.DateClosed = NULL, b.Updated = NOW(3) WHERE b.StockBatchID = StockBatchID;
END//

-- What of a batch went into production, per item (the return dialog): quantity and weight booked in less what was
-- returned since (MovementSource 14).
CREATE OR REPLACE PROCEDURE QRY_ProductionInputBarcode(IN Barcode VARCHAR(50))
BEGIN
  SELECT si.StockItemID, si.StockTypeID, si.Description, si.UnitName, si.DefaultWeight,
         SUM(pi.Quantity) - IFNULL((SELECT SUM(m.Quantity) FROM PM_StockBatchMovements m WHERE m.StockItemID = si.StockItemID
                                       AND m.MovementSource = 14 AND m.RecordStatus < 201), 0) AS Quantity,
         SUM(IFNULL(pi.NetWeight, 0)) - IFNULL((SELECT SUM(IFNULL(m.NetWeight, 0)) FROM PM_StockBatchMovements m WHERE m.StockItemID = si.StockItemID
                                       AND m.MovementSource = 14 AND m.RecordStatus < 201), 0) AS NetWeight
    FROM VW_StockItems si JOIN PM_ProductionJobInput pi ON pi.StockItemID = si.StockItemID AND pi.RecordStatus < 201
   WHERE si.Barcode = Barcode
   GROUP BY si.StockItemID, si.StockTypeID, si.Description, si.UnitName, si.DefaultWeight
   ORDER BY si.StockTypeID;
END//

-- The job line running on a production line (status 2 started, 3 paused or 4 stopped, the started one first),
-- with its job, stock code, status caption and the stock code's quantity type.
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_LineCurrent(IN ProductionLine INT)
BEGIN
  SELECT l.ProductionLineID, l.ProductionJobID, l.StockCodeID, j.JobRef, s.Description, ps.ResourceID,
         l.Status AS ProductionStatusID, s.QuantityType, s.QuantityPerUnit, l.UnitStockCodeID
    FROM PM_ProductionJobLine l
    JOIN PM_ProductionJob j ON j.ProductionJobID = l.ProductionJobID
    LEFT JOIN VW_StockCode s ON s.StockCodeID = l.StockCodeID
    LEFT JOIN APP_ProductionStatus ps ON ps.ProductionStatusID = l.Status
   WHERE l.LocationID = ProductionLine AND l.Status IN (2, 3, 4) AND l.RecordStatus < 201 AND j.RecordStatus < 201
   ORDER BY IF(l.Status = 2, 0, 1), l.StartTime DESC
   LIMIT 1;
END//

-- The job lines planned on a production line that can be started (planned, or stopped with the line down).
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_LinePlanned(IN ProductionLine INT)
BEGIN
  SELECT l.ProductionLineID, j.JobRef, s.DisplayText AS StockCode, l.Quantity, l.StartTime, l.FinishTime, l.Status
    FROM PM_ProductionJobLine l
    JOIN PM_ProductionJob j ON j.ProductionJobID = l.ProductionJobID
    LEFT JOIN VW_StockCode s ON s.StockCodeID = l.StockCodeID
   WHERE l.LocationID = ProductionLine AND l.Status IN (1, 4) AND l.RecordStatus < 201 AND j.RecordStatus < 201
   ORDER BY l.StartTime, l.ProductionLineID;
END//

-- The quantities the output and waste checks weigh (one row). For the job (of the line, or given): QuantityIn the
-- net weight booked in, QuantityOutJob the net weight put out (final, return and waste). For the line: QuantityOutLine
-- the items (or weight) of its final output, TotalWeightOutLine that output's net weight, QuantityInStockCode the
-- weight booked in of what the line's product is made from (its mix; all input when it has none), QuantityRequired
-- the line's planned quantity. Without a line the line figures cover every line of the job.
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_Quantity(IN ProductionLineID INT, IN ProductionJobID INT)
BEGIN
  DECLARE vJob INT DEFAULT ProductionJobID;
  DECLARE vLine INT DEFAULT IFNULL(ProductionLineID, 0);
  DECLARE vLoc INT DEFAULT NULL;
  DECLARE vCode INT DEFAULT NULL;
  IF vLine > 0 THEN
    SELECT l.ProductionJobID, l.LocationID, l.StockCodeID INTO vJob, vLoc, vCode
      FROM PM_ProductionJobLine l WHERE l.ProductionLineID = vLine;
  END IF;
  SELECT
    (SELECT IFNULL(SUM(pi.NetWeight), 0) FROM PM_ProductionJobInput pi
      WHERE pi.ProductionJobID = vJob AND pi.RecordStatus < 201) AS QuantityIn,
    (SELECT IFNULL(SUM(pi.NetWeight), 0) FROM PM_ProductionJobInput pi JOIN PM_StockBatchItems bi ON bi.StockItemID = pi.StockItemID
      WHERE pi.ProductionJobID = vJob AND pi.RecordStatus < 201
        AND (vCode IS NULL OR bi.StockCodeID = vCode
             OR NOT EXISTS (SELECT 1 FROM PM_StockCodeMix m WHERE m.ParentStockCodeID = vCode AND m.RecordStatus < 201)
             OR bi.StockCodeID IN (SELECT m.StockCodeID FROM PM_StockCodeMix m WHERE m.ParentStockCodeID = vCode AND m.RecordStatus < 201))) AS QuantityInStockCode,
    (SELECT IFNULL(SUM(o.NetWeight), 0) FROM PM_ProductionJobOutput o
      WHERE o.ProductionJobID = vJob AND o.RecordStatus < 201) AS QuantityOutJob,
    (SELECT IFNULL(SUM(o.ItemCount), 0) FROM PM_ProductionJobOutput o
      WHERE o.ProductionJobID = vJob AND o.OutputType = 1 AND o.RecordStatus < 201
        AND (vLoc IS NULL OR o.SourceLocationID = vLoc)) AS QuantityOutLine,
    (SELECT IFNULL(SUM(o.NetWeight), 0) FROM PM_ProductionJobOutput o
      WHERE o.ProductionJobID = vJob AND o.OutputType = 1 AND o.RecordStatus < 201
        AND (vLoc IS NULL OR o.SourceLocationID = vLoc)) AS TotalWeightOutLine,
    (SELECT IFNULL(SUM(l.Quantity), 0) FROM PM_ProductionJobLine l
      WHERE l.ProductionJobID = vJob AND l.RecordStatus < 201 AND (vLine = 0 OR l.ProductionLineID = vLine)) AS QuantityRequired;
END//

-- A job's figures for the info grids (one row, each column a line of the grid): in, out, waste and the yield (out
-- over in, per cent) for the job, or for one production line of it.
CREATE OR REPLACE PROCEDURE QRY_ProductionJobFigures(IN pJob INT, IN pLoc INT)
BEGIN
  DECLARE vIn DECIMAL(18,4); DECLARE vOut DECIMAL(18,4); DECLARE vReturn DECIMAL(18,4); DECLARE vWaste DECIMAL(18,4);
  SELECT IFNULL(SUM(pi.NetWeight), 0) INTO vIn FROM PM_ProductionJobInput pi
   WHERE pi.ProductionJobID = pJob AND pi.RecordStatus < 201 AND (pLoc IS NULL OR pi.LocationID = pLoc);
  SELECT IFNULL(SUM(IF(o.OutputType = 1, o.NetWeight, 0)), 0), IFNULL(SUM(IF(o.OutputType = 2, o.NetWeight, 0)), 0),
         IFNULL(SUM(IF(o.OutputType = 99, o.NetWeight, 0)), 0) INTO vOut, vReturn, vWaste
    FROM PM_ProductionJobOutput o
   WHERE o.ProductionJobID = pJob AND o.RecordStatus < 201 AND (pLoc IS NULL OR o.SourceLocationID = pLoc);
  SELECT j.JobRef, j.ProductionNo, j.Description AS StockCode, vIn AS QuantityIn, vOut AS QuantityOut,
         vReturn AS QuantityReturned, vWaste AS QuantityWaste,
         IF(vIn - vReturn > 0, ROUND(vOut * 100 / (vIn - vReturn), 1), NULL) AS Yield
    FROM VW_ProductionJob j WHERE j.ProductionJobID = pJob;
END//

-- The info panel of production out: the line's job and its figures on this line, with the quantity planned.
CREATE OR REPLACE PROCEDURE QRY_ProductionLineInfo(IN ProductionLineID INT)
BEGIN
  DECLARE vJob INT; DECLARE vLoc INT;
  SELECT l.ProductionJobID, l.LocationID INTO vJob, vLoc FROM PM_ProductionJobLine l WHERE l.ProductionLineID = ProductionLineID;
  IF vJob IS NOT NULL THEN
    CALL QRY_ProductionJobFigures(vJob, vLoc);
  ELSE
    SELECT NULL AS JobRef, NULL AS ProductionNo, NULL AS StockCode, NULL AS QuantityIn, NULL AS QuantityOut,
           NULL AS QuantityReturned, NULL AS QuantityWaste, NULL AS Yield FROM DUAL WHERE 1 = 0;
  END IF;
END//

-- The info panel of production waste: the job's figures (on one line when LineID, a production line, is given).
CREATE OR REPLACE PROCEDURE QRY_ProductionJobInfo(IN ProductionJobID INT, IN LineID INT)
BEGIN
  CALL QRY_ProductionJobFigures(ProductionJobID, LineID);
END//

-- Open sales order lines the line's output can be allocated to (SalesItemID first): orders not yet dispatched
-- (OrderStatus below 3) of the line's stock code, for the job's customer when it has one.
CREATE OR REPLACE PROCEDURE QRY_ProductionAvailableOrders(IN ProductionLineID INT)
BEGIN
  SELECT i.SalesItemID, IFNULL(c.CustomerName, '') AS CustomerText, o.OrderRef, DATE(o.OrderDate) AS OrderDate
    FROM PM_ProductionJobLine l
    JOIN PM_ProductionJob j ON j.ProductionJobID = l.ProductionJobID
    JOIN PM_SalesOrderItems i ON i.StockCodeID = l.StockCodeID AND i.RecordStatus < 201
    JOIN PM_SalesOrder o ON o.SalesOrderID = i.SalesOrderID AND o.RecordStatus < 201 AND o.OrderStatus < 3
    LEFT JOIN PM_Customer c ON c.CustomerID = o.CustomerID
   WHERE l.ProductionLineID = ProductionLineID
     AND (j.CustomerID IS NULL OR o.CustomerID = j.CustomerID OR c.ParentCustomerID = j.CustomerID)
   ORDER BY o.OrderDate, o.OrderRef;
END//

-- The stock codes that went into the line's job (what a return output can be booked as).
CREATE OR REPLACE PROCEDURE QRY_ProductionSourceStockCodes(IN ProductionLineID INT)
BEGIN
  SELECT DISTINCT s.StockCodeID, s.DisplayText
    FROM PM_ProductionJobLine l
    JOIN PM_ProductionJobInput pi ON pi.ProductionJobID = l.ProductionJobID AND pi.RecordStatus < 201
    JOIN PM_StockBatchItems bi ON bi.StockItemID = pi.StockItemID
    JOIN VW_StockCode s ON s.StockCodeID = bi.StockCodeID
   WHERE l.ProductionLineID = ProductionLineID AND s.StockTypeID <= 4
   ORDER BY s.DisplayText;
END//

-- Closes the jobs whose live lines are all closed (status 5): their status becomes the last order status (3).
CREATE OR REPLACE PROCEDURE UP_ProductionJobStatusClosed()
BEGIN
  UPDATE PM_ProductionJob j SET j.JobStatus = 3, j.Updated = NOW(3)
   WHERE j.RecordStatus < 201 AND IFNULL(j.JobStatus, 0) <> 3
     AND EXISTS (SELECT 1 FROM PM_ProductionJobLine l WHERE l.ProductionJobID = j.ProductionJobID AND l.RecordStatus < 201)
     AND NOT EXISTS (SELECT 1 FROM PM_ProductionJobLine l WHERE l.ProductionJobID = j.ProductionJobID
                        AND l.RecordStatus < 201 AND l.Status <> 5);
END//

-- Output booked (final and return, not waste) between two dates at a site (0 = any), newest first; the output ID
-- first (reprint and delete read it) and the barcode by name.
CREATE OR REPLACE PROCEDURE QRY_ProductionOutputDateRange(IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN LocationID INT)
BEGIN
  SELECT o.ProductionOutputID, o.Barcode, j.JobRef, s.DisplayText AS StockCode, loc.LocationName AS ProductionLine,
         o.UnitQuantity, o.ItemCount, o.NetWeight, o.DateOut, IF(o.OutputType = 2, 'Return', 'Final') AS OutputType
    FROM PM_ProductionJobOutput o
    LEFT JOIN PM_ProductionJob j ON j.ProductionJobID = o.ProductionJobID
    LEFT JOIN VW_StockCode s ON s.StockCodeID = o.StockCodeID
    LEFT JOIN PM_Location loc ON loc.LocationID = o.SourceLocationID
   WHERE o.RecordStatus < 201 AND o.OutputType <> 99 AND o.DateOut BETWEEN DateFrom AND DateTo
     AND (IFNULL(LocationID, 0) = 0 OR o.LocationID IN
            (SELECT t2.LocationID FROM FNC_GetTopLocationID t JOIN FNC_GetTopLocationID t2 ON t2.TopLocationID = t.TopLocationID
              WHERE t.LocationID = LocationID))
   ORDER BY o.DateOut DESC, o.ProductionOutputID DESC;
END//

-- A job's waste (OutputType 99), on one production line when given; the output ID first.
CREATE OR REPLACE PROCEDURE QRY_ProductionJob_Waste(IN ProductionJobID INT, IN ProductionLineID INT)
BEGIN
  SELECT o.ProductionOutputID, o.Barcode, s.DisplayText AS StockCode, loc.LocationName AS ProductionLine,
         o.UnitQuantity, o.GrossWeight, o.NetWeight, o.DateOut
    FROM PM_ProductionJobOutput o
    LEFT JOIN VW_StockCode s ON s.StockCodeID = o.StockCodeID
    LEFT JOIN PM_Location loc ON loc.LocationID = o.SourceLocationID
   WHERE o.OutputType = 99 AND o.RecordStatus < 201
     AND ((IFNULL(ProductionJobID, 0) = 0 AND o.ProductionJobID IS NULL) OR o.ProductionJobID = ProductionJobID)
     AND (ProductionLineID IS NULL OR o.SourceLocationID = ProductionLineID)
   ORDER BY o.DateOut DESC, o.ProductionOutputID DESC;
END//

-- Undoes an output (or waste): it is deleted with its stock movements (MovementSource 5), and its batch (given, or
-- found by the output's barcode) too once nothing else is left in it.
CREATE OR REPLACE PROCEDURE UP_RemoveFromProduction(IN StockBatchID INT, IN ProductionOutputID INT)
BEGIN
  DECLARE vBatch INT DEFAULT StockBatchID;
  IF vBatch IS NULL THEN
    SELECT MIN(b.StockBatchID) INTO vBatch FROM PM_StockBatch b JOIN PM_ProductionJobOutput o ON o.Barcode = b.Barcode
     WHERE o.ProductionOutputID = ProductionOutputID AND b.RecordStatus < 201;
  END IF;
  UPDATE PM_ProductionJobOutput o SET o.RecordStatus = 201, o.Updated = NOW(3) WHERE o.ProductionOutputID = ProductionOutputID;
  UPDATE PM_StockBatchMovements m JOIN PM_StockBatchItems i ON i.StockItemID = m.StockItemID
     SET m.RecordStatus = 201, m.Updated = NOW(3)
   WHERE i.StockBatchID = vBatch AND m.MovementSource = 5 AND m.MovementSourceID = ProductionOutputID AND m.RecordStatus < 201;
  UPDATE PM_StockBatch b SET b.RecordStatus = 201, b.Updated = NOW(3)
   WHERE b.StockBatchID = vBatch AND NOT EXISTS
         (SELECT 1 FROM PM_StockBatchMovements m JOIN PM_StockBatchItems i ON i.StockItemID = m.StockItemID
           WHERE i.StockBatchID = vBatch AND m.RecordStatus < 201);
END//

-- ---------- reports (frmPrintFieldProduction: TEMP_Selected holds the user's goods intakes, or fields) ----------
-- Each selected intake: supplier, field, stock code, date and weight in, with what its stock went on to make.
CREATE OR REPLACE PROCEDURE RPT_FieldProduction_Intake(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT g.GoodsIntakeID, g.Barcode, su.SupplierName, f.FieldName, s.DisplayText AS StockCode, g.DateArrived,
         g.NetWeight AS IntakeWeight, DateFrom AS DateFrom, DateTo AS DateTo
    FROM TEMP_Selected t
    JOIN VW_GoodsIntake g ON g.GoodsIntakeID = t.SelectedID
    LEFT JOIN PM_Supplier su ON su.SupplierID = g.SupplierID
    LEFT JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = g.PMFieldCroppingGUID
    LEFT JOIN VW_CW_Field f ON f.PMFieldID = fc.PMFieldID
    LEFT JOIN VW_StockCode s ON s.StockCodeID = g.StockCodeID
   WHERE t.UserID = UserID
   ORDER BY su.SupplierName, g.DateArrived, g.GoodsIntakeID;
END//

-- The production output made from the selected intakes' stock (input batches whose barcode is the intake's),
-- booked between the dates; GoodsIntakeID links it to the intake.
CREATE OR REPLACE PROCEDURE RPT_FieldProduction_Output(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT DISTINCT g.GoodsIntakeID, j.JobRef, s.DisplayText AS OutputStockCode, o.Barcode AS OutputBarcode,
         o.UnitQuantity, o.NetWeight AS OutputWeight, o.DateOut
    FROM TEMP_Selected t
    JOIN VW_GoodsIntake g ON g.GoodsIntakeID = t.SelectedID
    JOIN PM_StockBatch b ON b.Barcode = g.Barcode AND b.RecordStatus < 201
    JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
    JOIN PM_ProductionJobInput pi ON pi.StockItemID = bi.StockItemID AND pi.RecordStatus < 201
    JOIN PM_ProductionJobOutput o ON o.ProductionJobID = pi.ProductionJobID AND o.RecordStatus < 201 AND o.OutputType = 1
    LEFT JOIN PM_ProductionJob j ON j.ProductionJobID = o.ProductionJobID
    LEFT JOIN VW_StockCode s ON s.StockCodeID = o.StockCodeID
   WHERE t.UserID = UserID AND o.DateOut BETWEEN DateFrom AND DateTo
   ORDER BY g.GoodsIntakeID, o.DateOut;
END//

-- Stock movements between the dates of the batches the selected intakes made.
CREATE OR REPLACE PROCEDURE RPT_FieldStock(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT g.GoodsIntakeID, g.Barcode, su.SupplierName, s.DisplayText AS StockCode, m.MovementDate,
         IFNULL(ms.Movement, m.MovementSource) AS Movement, m.Quantity, m.NetWeight
    FROM TEMP_Selected t
    JOIN VW_GoodsIntake g ON g.GoodsIntakeID = t.SelectedID
    JOIN PM_StockBatch b ON b.Barcode = g.Barcode AND b.RecordStatus < 201
    JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID AND bi.RecordStatus < 201
    JOIN PM_StockBatchMovements m ON m.StockItemID = bi.StockItemID AND m.RecordStatus < 201
    LEFT JOIN APP_MovementSources ms ON ms.MovementTypeID = m.MovementSource
    LEFT JOIN PM_Supplier su ON su.SupplierID = g.SupplierID
    LEFT JOIN VW_StockCode s ON s.StockCodeID = bi.StockCodeID
   WHERE t.UserID = UserID AND m.MovementDate BETWEEN DateFrom AND DateTo
   ORDER BY g.Barcode, m.MovementDate;
END//

-- Packout per selected field: the weight harvested into intake between the dates, the weight produced from it and
-- the packout (produced over harvested, per cent).
CREATE OR REPLACE PROCEDURE RPT_CroppingPackout(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT x.PMFieldID, x.FieldName, x.IntakeWeight, x.InputWeight, x.OutputWeight,
         IF(x.IntakeWeight > 0, ROUND(x.OutputWeight * 100 / x.IntakeWeight, 1), NULL) AS Packout
    FROM (SELECT f.PMFieldID, f.FieldName,
                 (SELECT IFNULL(SUM(g.NetWeight), 0) FROM VW_GoodsIntake g JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = g.PMFieldCroppingGUID
                   WHERE fc.PMFieldID = f.PMFieldID AND g.DateArrived BETWEEN DateFrom AND DateTo) AS IntakeWeight,
                 (SELECT IFNULL(SUM(pi.NetWeight), 0) FROM VW_GoodsIntake g JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = g.PMFieldCroppingGUID
                    JOIN PM_StockBatch b ON b.Barcode = g.Barcode AND b.RecordStatus < 201
                    JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
                    JOIN PM_ProductionJobInput pi ON pi.StockItemID = bi.StockItemID AND pi.RecordStatus < 201
                   WHERE fc.PMFieldID = f.PMFieldID AND g.DateArrived BETWEEN DateFrom AND DateTo) AS InputWeight,
                 (SELECT IFNULL(SUM(o.NetWeight), 0) FROM PM_ProductionJobOutput o
                   WHERE o.OutputType = 1 AND o.RecordStatus < 201 AND o.ProductionJobID IN
                         (SELECT pi.ProductionJobID FROM VW_GoodsIntake g JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = g.PMFieldCroppingGUID
                            JOIN PM_StockBatch b ON b.Barcode = g.Barcode AND b.RecordStatus < 201
                            JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
                            JOIN PM_ProductionJobInput pi ON pi.StockItemID = bi.StockItemID AND pi.RecordStatus < 201
                           WHERE fc.PMFieldID = f.PMFieldID AND g.DateArrived BETWEEN DateFrom AND DateTo)) AS OutputWeight
            FROM TEMP_Selected t JOIN VW_CW_Field f ON f.PMFieldID = t.SelectedID
           WHERE t.UserID = UserID) x
   ORDER BY x.FieldName;
END//

-- frmPrintProductionOutput: the output booked between two dates, of one job (or every job for 0), by job.
CREATE OR REPLACE PROCEDURE RPT_ProductionOutput(IN ProductionJobID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT j.ProductionJobID, j.JobRef, j.ProductionNo, o.ProductionOutputID, o.Barcode, s.DisplayText AS StockCode,
         loc.LocationName AS ProductionLine, CASE o.OutputType WHEN 1 THEN 'Final' WHEN 2 THEN 'Return' ELSE 'Waste' END AS OutputType,
         o.UnitQuantity, o.ItemCount, o.NetWeight, o.DateOut, DateFrom AS DateFrom, DateTo AS DateTo
    FROM PM_ProductionJobOutput o
    JOIN VW_ProductionJob j ON j.ProductionJobID = o.ProductionJobID
    LEFT JOIN VW_StockCode s ON s.StockCodeID = o.StockCodeID
    LEFT JOIN PM_Location loc ON loc.LocationID = o.SourceLocationID
   WHERE o.RecordStatus < 201 AND o.DateOut BETWEEN DateFrom AND DateTo
     AND (IFNULL(ProductionJobID, 0) = 0 OR o.ProductionJobID = ProductionJobID)
   ORDER BY j.ProductionJobID, o.DateOut, o.ProductionOutputID;
END//

DELIMITER ;
