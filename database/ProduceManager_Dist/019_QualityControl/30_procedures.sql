-- 019 Quality Control procedures, named and parameterised as the code calls them (parameters without @). Columns
-- are always qualified (in a MariaDB routine an unqualified name that is also a parameter is the parameter); a
-- parameter the caller leaves out arrives as NULL.
DELIMITER $$

-- ---------- frmRejectCheck ----------
-- What a delivery line (GRN, supplier, consignment line) took in and what its checks have rejected so far: the
-- intake weight, the arrival (RejectType 1) and production (RejectType 2) reject weights, and the weight of its
-- batches that went into production (their ToProduction movements, written negative).
CREATE OR REPLACE PROCEDURE QRY_RejectWeightCheck(IN ConsignmentItemID INT, IN SupplierID INT, IN GRN VARCHAR(50))
BEGIN
  SELECT (SELECT IFNULL(SUM(g.NetWeight), 0) FROM PM_GoodsIntake g JOIN PM_Delivery d ON d.DeliveryID = g.DeliveryID
           WHERE d.GRN = GRN AND g.SupplierID = SupplierID AND g.ConsignmentItemID = ConsignmentItemID
             AND g.RecordStatus < 201) AS TotalIntakeWeight,
         (SELECT IFNULL(SUM(c.SampleSize), 0) FROM PM_ArrivalQACheck c
            JOIN PM_ArrivalQACheckStock s ON s.ArrivalQAID = c.ArrivalQAID
           WHERE s.GRN = GRN AND s.SupplierID = SupplierID AND s.ConsignmentItemID = ConsignmentItemID
             AND c.RejectType = 1 AND c.RecordStatus < 201) AS TotalRejectWeight,
         (SELECT IFNULL(SUM(c.SampleSize), 0) FROM PM_ArrivalQACheck c
            JOIN PM_ArrivalQACheckStock s ON s.ArrivalQAID = c.ArrivalQAID
           WHERE s.GRN = GRN AND s.SupplierID = SupplierID AND s.ConsignmentItemID = ConsignmentItemID
             AND c.RejectType = 2 AND c.RecordStatus < 201) AS TotalProdRejectWeight,
         (SELECT IFNULL(-SUM(m.NetWeight), 0) FROM PM_GoodsIntake g JOIN PM_Delivery d ON d.DeliveryID = g.DeliveryID
            JOIN PM_StockBatch b ON b.Barcode = g.Barcode AND b.RecordStatus < 201
            JOIN PM_StockBatchItems i ON i.StockBatchID = b.StockBatchID AND i.RecordStatus < 201
            JOIN PM_StockBatchMovements m ON m.StockItemID = i.StockItemID AND m.MovementSource = 4 AND m.RecordStatus < 201
           WHERE d.GRN = GRN AND g.SupplierID = SupplierID AND g.ConsignmentItemID = ConsignmentItemID
             AND g.RecordStatus < 201) AS QuantityIntoProduction;
END$$

-- The consignment line the check is on, field by field (the form lists each column with its caption).
CREATE OR REPLACE PROCEDURE QRY_ConsignmentItemDetail(IN ConsignmentItemID INT)
BEGIN
  SELECT c.ConsignmentNo, su.SupplierName, sc.DisplayText AS StockCode, ci.Quantity, ci.UnitQuantity,
         ci.QuantityAccepted, ci.DateRequired
    FROM PM_ConsignmentItems ci
    JOIN PM_Consignment c ON c.ConsignmentID = ci.ConsignmentID
    LEFT JOIN PM_Supplier su ON su.SupplierID = c.SupplierID
    LEFT JOIN VW_StockCode sc ON sc.StockCodeID = ci.StockCodeID
   WHERE ci.ConsignmentItemID = ConsignmentItemID;
END$$

-- The delivery line a scanned batch barcode came in on (its goods intake, by barcode or through the batch's
-- intakes): location, GRN, supplier, consignment line and crate unit, which the form selects in that order.
CREATE OR REPLACE PROCEDURE QRY_GetRejectBarcodeDetails(IN Barcode VARCHAR(50))
BEGIN
  SELECT d.LocationID, d.GRN, g.SupplierID, g.ConsignmentItemID, g.UnitStockCodeID
    FROM PM_GoodsIntake g JOIN PM_Delivery d ON d.DeliveryID = g.DeliveryID
   WHERE g.RecordStatus < 201
     AND (g.Barcode = Barcode
          OR g.GoodsIntakeID IN (SELECT bi.GoodsIntakeID FROM PM_StockBatchIntake bi
                                   JOIN PM_StockBatch b ON b.StockBatchID = bi.StockBatchID
                                  WHERE b.Barcode = Barcode AND b.RecordStatus < 201))
   ORDER BY g.GoodsIntakeID
   LIMIT 1;
END$$

-- ---------- frmRejectWeights ----------
-- The checks entered between the dates (a GRN and a location narrow them; NULL = all). The first ten columns are
-- keys and the values as stored (hidden on the form); the editable ones are Reject Crates, Reject Weight and Gross
-- Weight. DefaultWeight is the weight of one crate (the intake's unit stock code); StockBatchID/StockCodeID the
-- checked batch and its produce item, Closed whether that batch is closed.
CREATE OR REPLACE PROCEDURE QRY_RejectWeights(IN GRN VARCHAR(50), IN DateFrom DATETIME(3), IN DateTo DATETIME(3),
                                              IN LocationID INT)
BEGIN
  SELECT c.ArrivalQAID, b.StockBatchID, ci.StockCodeID, IFNULL(u.DefaultWeight, 0) AS DefaultWeight,
         c.SampleCount AS ORGRejectCrates, c.SampleSize AS ORGRejectWeight, c.UsableSize AS ORGGrossWeight,
         c.Exported, IFNULL(b.Closed, 0) AS Closed, c.LocationID,
         c.DateEntered, s.GRN, su.SupplierName, sc.DisplayText AS StockCode, s.Barcode,
         IF(c.RejectType = 2, 'Production', 'Arrival') AS RejectType,
         c.SampleCount AS `Reject Crates`, c.SampleSize AS `Reject Weight`, c.UsableSize AS `Gross Weight`
    FROM PM_ArrivalQACheck c
    JOIN PM_ArrivalQACheckStock s ON s.ArrivalQAID = c.ArrivalQAID
    LEFT JOIN PM_ConsignmentItems ci ON ci.ConsignmentItemID = s.ConsignmentItemID
    LEFT JOIN VW_StockCode sc ON sc.StockCodeID = ci.StockCodeID
    LEFT JOIN PM_Supplier su ON su.SupplierID = s.SupplierID
    LEFT JOIN PM_StockBatch b ON b.Barcode = s.Barcode AND b.RecordStatus < 201
    LEFT JOIN PM_StockCode u ON u.StockCodeID =
         (SELECT MIN(g.UnitStockCodeID) FROM PM_GoodsIntake g JOIN PM_Delivery d ON d.DeliveryID = g.DeliveryID
           WHERE d.GRN = s.GRN AND g.SupplierID = s.SupplierID AND g.ConsignmentItemID = s.ConsignmentItemID
             AND g.RecordStatus < 201)
   WHERE c.RecordStatus < 201
     AND c.DateEntered BETWEEN DateFrom AND DateTo
     AND (GRN IS NULL OR s.GRN = GRN)
     AND (LocationID IS NULL OR c.LocationID = LocationID)
   ORDER BY c.DateEntered, c.ArrivalQAID;
END$$

-- ---------- frmStockQAStatus ----------
-- The open batches at this user's TEMP_Selected locations, one row per batch (its produce item, else its first
-- item), of one QA status (0 = all) and stock group (StockType: 0 all, else APP_StockType.StockMainGroup, as the
-- stock screens filter). The first column is hidden; RecordStatus is read when a batch is released.
CREATE OR REPLACE PROCEDURE QRY_Stocks_QAHold(IN UserID INT, IN QAStatusId INT, IN StockType INT)
BEGIN
  SELECT si.StockBatchID, si.Barcode, si.DisplayText AS StockCode, l.LocationName, su.SupplierName, qa.QAStatus,
         si.TotalQuantity, si.UnitName, si.TotalWeight, si.DateAdded, si.LastMovement, si.UseByDate, b.RecordStatus
    FROM VW_StockItems si
    JOIN PM_StockBatch b ON b.StockBatchID = si.StockBatchID AND b.RecordStatus < 201
    JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.LocationID
    LEFT JOIN APP_StockType st ON st.StockTypeID = si.StockTypeID
    LEFT JOIN PM_Location l ON l.LocationID = si.LocationID
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN APP_QAStatus qa ON qa.QAStatusID = si.QAStatus
   WHERE si.Closed = 0
     AND si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f WHERE f.StockBatchID = si.StockBatchID
                             AND f.StockTypeID = (SELECT MIN(g.StockTypeID) FROM VW_StockItems g
                                                   WHERE g.StockBatchID = si.StockBatchID))
     AND (IFNULL(QAStatusId, 0) = 0 OR si.QAStatus = QAStatusId)
     AND (IFNULL(StockType, 0) = 0 OR st.StockMainGroup = StockType)
   ORDER BY si.DisplayText, si.Barcode;
END$$

-- ---------- frmPrintSupplierRejection ----------
-- The QA actions ticked on the form (this user's TEMP_SelectedNodes) taken between the dates on batches of the
-- chosen suppliers (TEMP_Selected; a batch's supplier is its produce item's), by supplier and date.
CREATE OR REPLACE PROCEDURE RPT_SupplierRejection(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT su.SupplierID, su.SupplierName, q.ActionDate, a.QAAction, b.Barcode, si.DisplayText AS StockCode,
         l.LocationName, q.StockQuantity, si.UnitName, q.StockPercentage, q.Comments, u.UserName
    FROM PM_StockBatchQAAction q
    JOIN APP_QAAction a ON a.QAActionID = q.QAActionID
    JOIN TEMP_SelectedNodes n ON n.UserID = UserID AND n.SelectedID = q.QAActionID
    JOIN PM_StockBatch b ON b.StockBatchID = q.StockBatchID
    JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(f.StockItemID) FROM VW_StockItems f
                                                WHERE f.StockBatchID = b.StockBatchID AND f.SupplierID IS NOT NULL
                                                  AND f.StockTypeID = (SELECT MIN(g.StockTypeID) FROM VW_StockItems g
                                                                        WHERE g.StockBatchID = b.StockBatchID
                                                                          AND g.SupplierID IS NOT NULL))
    JOIN TEMP_Selected ts ON ts.UserID = UserID AND ts.SelectedID = si.SupplierID
    JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN PM_Location l ON l.LocationID = b.LocationID
    LEFT JOIN PM_User u ON u.UserID = q.UserID
   WHERE q.RecordStatus < 201 AND q.ActionDate BETWEEN DateFrom AND DateTo
   ORDER BY su.SupplierName, q.ActionDate, q.StockQAActionID;
END$$

-- ---------- frmWeightPerformanceReport ----------
-- Intake weight against reject weight for the deliveries dispatched between the dates, per delivery line (GRN,
-- supplier, consignment line), summed by Type: 0 one overall line, 1 supplier, 2 region, 3 stock code, 4 GRN. A
-- SupplierID, RegionID, StockCodeID or GRN given narrows it. OnlyShowExported counts only exported checks and the
-- lines that have one. RejectPercent = reject weight / intake weight x 100.
CREATE OR REPLACE PROCEDURE RPT_WeightPerformance(IN SupplierID INT, IN RegionID INT, IN StockCodeID INT,
                                                  IN GRN VARCHAR(50), IN DateFrom DATETIME(3), IN DateTo DATETIME(3),
                                                  IN OnlyShowExported BOOLEAN, IN `Type` INT)
BEGIN
  SELECT CASE IFNULL(`Type`, 0) WHEN 1 THEN su.SupplierName WHEN 2 THEN IFNULL(r.RegionName, '(none)')
              WHEN 3 THEN sc.DisplayText WHEN 4 THEN k.GRN ELSE 'All deliveries' END AS GroupName,
         CASE IFNULL(`Type`, 0) WHEN 1 THEN 'Supplier' WHEN 2 THEN 'Region' WHEN 3 THEN 'Stock code'
              WHEN 4 THEN 'GRN' ELSE 'Overall summary' END AS ReportType,
         DateFrom AS DateFrom, DateTo AS DateTo,
         COUNT(DISTINCT k.GRN) AS Deliveries,
         SUM(k.IntakeWeight) AS IntakeWeight,
         SUM(k.ArrivalRejectWeight) AS ArrivalRejectWeight,
         SUM(k.ProductionRejectWeight) AS ProductionRejectWeight,
         SUM(k.ArrivalRejectWeight + k.ProductionRejectWeight) AS RejectWeight,
         SUM(k.IntakeWeight - k.ArrivalRejectWeight - k.ProductionRejectWeight) AS AcceptedWeight,
         IF(SUM(k.IntakeWeight) > 0,
            SUM(k.ArrivalRejectWeight + k.ProductionRejectWeight) / SUM(k.IntakeWeight) * 100, 0) AS RejectPercent
    FROM (SELECT d.GRN, g.SupplierID, g.ConsignmentItemID, MIN(ci.StockCodeID) AS StockCodeID,
                 SUM(IFNULL(g.NetWeight, 0)) AS IntakeWeight,
                 IFNULL((SELECT SUM(c.SampleSize) FROM PM_ArrivalQACheck c
                           JOIN PM_ArrivalQACheckStock s ON s.ArrivalQAID = c.ArrivalQAID
                          WHERE s.GRN = d.GRN AND s.SupplierID = g.SupplierID AND s.ConsignmentItemID = g.ConsignmentItemID
                            AND c.RejectType = 1 AND c.RecordStatus < 201
                            AND (IFNULL(OnlyShowExported, 0) = 0 OR c.Exported = 1)), 0) AS ArrivalRejectWeight,
                 IFNULL((SELECT SUM(c.SampleSize) FROM PM_ArrivalQACheck c
                           JOIN PM_ArrivalQACheckStock s ON s.ArrivalQAID = c.ArrivalQAID
                          WHERE s.GRN = d.GRN AND s.SupplierID = g.SupplierID AND s.ConsignmentItemID = g.ConsignmentItemID
                            AND c.RejectType = 2 AND c.RecordStatus < 201
                            AND (IFNULL(OnlyShowExported, 0) = 0 OR c.Exported = 1)), 0) AS ProductionRejectWeight
            FROM PM_GoodsIntake g
            JOIN PM_Delivery d ON d.DeliveryID = g.DeliveryID AND d.RecordStatus < 201
            LEFT JOIN PM_ConsignmentItems ci ON ci.ConsignmentItemID = g.ConsignmentItemID
           WHERE g.RecordStatus < 201 AND d.DispatchDate BETWEEN DateFrom AND DateTo
             AND (GRN IS NULL OR d.GRN = GRN)
             AND (IFNULL(OnlyShowExported, 0) = 0
                  OR EXISTS (SELECT 1 FROM PM_ArrivalQACheck c JOIN PM_ArrivalQACheckStock s ON s.ArrivalQAID = c.ArrivalQAID
                              WHERE s.GRN = d.GRN AND s.SupplierID = g.SupplierID
                                AND s.ConsignmentItemID = g.ConsignmentItemID AND c.Exported = 1 AND c.RecordStatus < 201))
           GROUP BY d.GRN, g.SupplierID, g.ConsignmentItemID) k
    LEFT JOIN PM_Supplier su ON su.SupplierID = k.SupplierID
    LEFT JOIN PM_Region r ON r.RegionID = su.RegionID
    LEFT JOIN VW_StockCode sc ON sc.StockCodeID = k.StockCodeID
   WHERE (SupplierID IS NULL OR k.SupplierID = SupplierID)
     AND (RegionID IS NULL OR su.RegionID = RegionID)
     AND (StockCodeID IS NULL OR k.StockCodeID = StockCodeID)
   GROUP BY CASE IFNULL(`Type`, 0) WHEN 1 THEN k.SupplierID WHEN 2 THEN IFNULL(su.RegionID, 0)
                 WHEN 3 THEN k.StockCodeID WHEN 4 THEN k.GRN ELSE 0 END
   ORDER BY GroupName;
END$$

DELIMITER ;
