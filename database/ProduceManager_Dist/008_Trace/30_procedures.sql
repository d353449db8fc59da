-- 008 Trace procedures. The trace screens store what the user ticked in TEMP_Selected and call an
-- APP_StockBatchIntake_Trace* procedure (QRY_Trace_PackCode for pack codes), which builds the user's trace set in
-- TEMP_Trace: the chosen stock batches, then every batch they came from (back) and went into (forward) through
-- production jobs (inputs -> outputs) and split/combined pallets (PM_StockBatchSource.SourceBatchID), the goods
-- intakes of those batches and their consignment items and field croppings. Each tab procedure lists one kind of
-- event of the set; the barcode trace builds the set of one batch under the key -StockBatchID.
-- Parameters keep the code's names; columns are always qualified (a bare name would be the parameter).

DELIMITER //

-- Back and forward from the start rows (Direction 0), then the intakes, consignment items and croppings.
CREATE OR REPLACE PROCEDURE TRC_Expand(pKey INT)
BEGIN
  DECLARE n INT DEFAULT 1;
  -- batches of the chosen intakes
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT pKey, 'B', ib.StockBatchID, 0
    FROM TEMP_Trace t
    JOIN (SELECT s.GoodsIntakeID, s.StockBatchID FROM PM_StockBatchSource s
           WHERE s.GoodsIntakeID IS NOT NULL AND s.RecordStatus < 201
          UNION
          SELECT g.GoodsIntakeID, b.StockBatchID FROM PM_GoodsIntake g
            JOIN PM_StockBatch b ON b.Barcode = g.Barcode AND b.RecordStatus < 201) ib ON ib.GoodsIntakeID = t.ID
   WHERE t.UserID = pKey AND t.Kind = 'I' AND t.Direction = 0
     AND NOT EXISTS (SELECT 1 FROM TEMP_Trace x WHERE x.UserID = pKey AND x.Kind = 'B' AND x.ID = ib.StockBatchID);
  -- forward: what the batches went into
  WHILE n > 0 DO
    INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
    SELECT DISTINCT pKey, 'B', l.StockBatchID, 1
      FROM (SELECT bi.StockBatchID AS SourceBatchID, ob.StockBatchID
              FROM PM_ProductionJobInput pin
              JOIN PM_StockBatchItems bi ON bi.StockItemID = pin.StockItemID
              JOIN PM_ProductionJobOutput po ON po.ProductionJobID = pin.ProductionJobID AND po.RecordStatus < 201
              JOIN PM_StockBatch ob ON ob.Barcode = po.Barcode AND ob.RecordStatus < 201
             WHERE pin.RecordStatus < 201
            UNION
            SELECT s.SourceBatchID, s.StockBatchID FROM PM_StockBatchSource s
             WHERE s.SourceBatchID IS NOT NULL AND s.RecordStatus < 201) l
      JOIN TEMP_Trace t ON t.UserID = pKey AND t.Kind = 'B' AND t.Direction >= 0 AND t.ID = l.SourceBatchID
     WHERE NOT EXISTS (SELECT 1 FROM TEMP_Trace x WHERE x.UserID = pKey AND x.Kind = 'B' AND x.ID = l.StockBatchID);
    SET n = ROW_COUNT();
  END WHILE;
  -- back: what the batches came from
  SET n = 1;
  WHILE n > 0 DO
    INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
    SELECT DISTINCT pKey, 'B', l.SourceBatchID, -1
      FROM (SELECT bi.StockBatchID AS SourceBatchID, ob.StockBatchID
              FROM PM_ProductionJobInput pin
              JOIN PM_StockBatchItems bi ON bi.StockItemID = pin.StockItemID
              JOIN PM_ProductionJobOutput po ON po.ProductionJobID = pin.ProductionJobID AND po.RecordStatus < 201
              JOIN PM_StockBatch ob ON ob.Barcode = po.Barcode AND ob.RecordStatus < 201
             WHERE pin.RecordStatus < 201
            UNION
            SELECT s.SourceBatchID, s.StockBatchID FROM PM_StockBatchSource s
             WHERE s.SourceBatchID IS NOT NULL AND s.RecordStatus < 201) l
      JOIN TEMP_Trace t ON t.UserID = pKey AND t.Kind = 'B' AND t.Direction <= 0 AND t.ID = l.StockBatchID
     WHERE NOT EXISTS (SELECT 1 FROM TEMP_Trace x WHERE x.UserID = pKey AND x.Kind = 'B' AND x.ID = l.SourceBatchID);
    SET n = ROW_COUNT();
  END WHILE;
  -- the goods intakes of every batch in the set
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT pKey, 'I', ib.GoodsIntakeID, MIN(t.Direction)
    FROM TEMP_Trace t
    JOIN (SELECT s.GoodsIntakeID, s.StockBatchID FROM PM_StockBatchSource s
           WHERE s.GoodsIntakeID IS NOT NULL AND s.RecordStatus < 201
          UNION
          SELECT g.GoodsIntakeID, b.StockBatchID FROM PM_GoodsIntake g
            JOIN PM_StockBatch b ON b.Barcode = g.Barcode AND b.RecordStatus < 201) ib ON ib.StockBatchID = t.ID
   WHERE t.UserID = pKey AND t.Kind = 'B'
     AND NOT EXISTS (SELECT 1 FROM TEMP_Trace x WHERE x.UserID = pKey AND x.Kind = 'I' AND x.ID = ib.GoodsIntakeID)
   GROUP BY ib.GoodsIntakeID;
  -- their consignment items (directly or through the harvest allocation they were picked for)
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT pKey, 'C', c.ConsignmentItemID, -1
    FROM (SELECT g.ConsignmentItemID FROM TEMP_Trace t JOIN PM_GoodsIntake g ON g.GoodsIntakeID = t.ID
           WHERE t.UserID = pKey AND t.Kind = 'I' AND g.ConsignmentItemID IS NOT NULL
          UNION
          SELECT a.ConsignmentItemID FROM TEMP_Trace t JOIN PM_GoodsIntake g ON g.GoodsIntakeID = t.ID
            JOIN PM_HarvestAllocationItems hi ON hi.HarvestAllocationItemID = g.HarvestAllocationItemID
            JOIN PM_HarvestAllocation a ON a.HarvestAllocationID = hi.HarvestAllocationID
           WHERE t.UserID = pKey AND t.Kind = 'I') c
   WHERE NOT EXISTS (SELECT 1 FROM TEMP_Trace x WHERE x.UserID = pKey AND x.Kind = 'C' AND x.ID = c.ConsignmentItemID);
  -- their field croppings, and those harvested for the chosen consignment items
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT pKey, 'F', fc.PMFieldCroppingID, -1
    FROM CW_FieldCropping fc
    JOIN (SELECT g.PMFieldCroppingGUID AS CroppingGUID FROM TEMP_Trace t JOIN PM_GoodsIntake g ON g.GoodsIntakeID = t.ID
           WHERE t.UserID = pKey AND t.Kind = 'I'
          UNION
          SELECT hi.PMFieldCroppingGUID FROM TEMP_Trace t JOIN PM_GoodsIntake g ON g.GoodsIntakeID = t.ID
            JOIN PM_HarvestAllocationItems hi ON hi.HarvestAllocationItemID = g.HarvestAllocationItemID
           WHERE t.UserID = pKey AND t.Kind = 'I'
          UNION
          SELECT hi.PMFieldCroppingGUID FROM TEMP_Trace t
            JOIN PM_HarvestAllocation a ON a.ConsignmentItemID = t.ID AND a.RecordStatus < 201
            JOIN PM_HarvestAllocationItems hi ON hi.HarvestAllocationID = a.HarvestAllocationID AND hi.RecordStatus < 201
           WHERE t.UserID = pKey AND t.Kind = 'C' AND t.Direction = 0) f ON f.CroppingGUID = fc.PMFieldCroppingGUID
   WHERE NOT EXISTS (SELECT 1 FROM TEMP_Trace x WHERE x.UserID = pKey AND x.Kind = 'F' AND x.ID = fc.PMFieldCroppingID);
END//

-- The set of one stock batch (barcode trace), kept under -StockBatchID.
CREATE OR REPLACE PROCEDURE TRC_FillBatch(pStockBatchID INT)
BEGIN
  DELETE FROM TEMP_Trace WHERE TEMP_Trace.UserID = -pStockBatchID;
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction) VALUES (-pStockBatchID, 'B', pStockBatchID, 0);
  CALL TRC_Expand(-pStockBatchID);
END//

-- ---------------------------------------------------------------- the screens' Trace buttons
CREATE OR REPLACE PROCEDURE APP_StockBatchIntake_TraceConsignment(UserID INT)
BEGIN
  DELETE FROM TEMP_Trace WHERE TEMP_Trace.UserID = UserID;
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT UserID, 'C', s.SelectedID, 0 FROM TEMP_Selected s WHERE s.UserID = UserID AND s.SelectedID IS NOT NULL;
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT UserID, 'I', g.GoodsIntakeID, 0
    FROM PM_GoodsIntake g
   WHERE g.RecordStatus < 201
     AND (g.ConsignmentItemID IN (SELECT s.SelectedID FROM TEMP_Selected s WHERE s.UserID = UserID)
          OR g.HarvestAllocationItemID IN (SELECT hi.HarvestAllocationItemID FROM PM_HarvestAllocationItems hi
                                             JOIN PM_HarvestAllocation a ON a.HarvestAllocationID = hi.HarvestAllocationID
                                             JOIN TEMP_Selected s ON s.SelectedID = a.ConsignmentItemID AND s.UserID = UserID));
  CALL TRC_Expand(UserID);
END//

CREATE OR REPLACE PROCEDURE APP_StockBatchIntake_TraceCrop(UserID INT)
BEGIN
  DELETE FROM TEMP_Trace WHERE TEMP_Trace.UserID = UserID;
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT UserID, 'F', s.SelectedID, 0 FROM TEMP_Selected s WHERE s.UserID = UserID AND s.SelectedID IS NOT NULL;
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT UserID, 'I', g.GoodsIntakeID, 0
    FROM PM_GoodsIntake g
    LEFT JOIN PM_HarvestAllocationItems hi ON hi.HarvestAllocationItemID = g.HarvestAllocationItemID
    JOIN CW_FieldCropping fc ON fc.PMFieldCroppingGUID = IFNULL(g.PMFieldCroppingGUID, hi.PMFieldCroppingGUID)
    JOIN TEMP_Selected s ON s.SelectedID = fc.PMFieldCroppingID AND s.UserID = UserID
   WHERE g.RecordStatus < 201;
  CALL TRC_Expand(UserID);
END//

CREATE OR REPLACE PROCEDURE APP_StockBatchIntake_TraceOrder(UserID INT)
BEGIN
  DELETE FROM TEMP_Trace WHERE TEMP_Trace.UserID = UserID;
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT UserID, 'B', bi.StockBatchID, 0
    FROM (SELECT di.StockItemID, di.SalesItemID FROM PM_DispatchItems di WHERE di.RecordStatus < 201
          UNION
          SELECT sa.StockItemID, sa.SalesItemID FROM PM_StockBatchAllocation sa WHERE sa.RecordStatus < 201) so
    JOIN PM_StockBatchItems bi ON bi.StockItemID = so.StockItemID
    JOIN TEMP_Selected s ON s.SelectedID = so.SalesItemID AND s.UserID = UserID;
  CALL TRC_Expand(UserID);
END//

-- frmTracePackCode: the outputs of the ticked production job lines' jobs.
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode(UserID INT)
BEGIN
  DELETE FROM TEMP_Trace WHERE TEMP_Trace.UserID = UserID;
  INSERT INTO TEMP_Trace (UserID, Kind, ID, Direction)
  SELECT DISTINCT UserID, 'B', b.StockBatchID, 0
    FROM TEMP_Selected s
    JOIN PM_ProductionJobLine l ON l.ProductionLineID = s.SelectedID
    JOIN PM_ProductionJobOutput po ON po.ProductionJobID = l.ProductionJobID AND po.RecordStatus < 201
    JOIN PM_StockBatch b ON b.Barcode = po.Barcode AND b.RecordStatus < 201
   WHERE s.UserID = UserID;
  CALL TRC_Expand(UserID);
END//

-- The date a trace (pack) code stands for.
CREATE OR REPLACE PROCEDURE QRY_Trace_GetDateFromCode(TraceCode VARCHAR(10))
BEGIN
  SELECT c.TraceDate FROM PM_TraceDateCodes c WHERE c.TraceCode = TraceCode AND c.RecordStatus < 201
   ORDER BY c.TraceDate DESC LIMIT 1;
END//

-- ---------------------------------------------------------------- what a trace set holds, one list per tab
CREATE OR REPLACE PROCEDURE TRC_Intake(pKey INT)
BEGIN
  SELECT g.Barcode, g.DateArrived, su.SupplierName, sc.StockCode, sc.Description, c.ConsignmentNo, g.ItemCount, g.NetWeight
    FROM TEMP_Trace t JOIN PM_GoodsIntake g ON g.GoodsIntakeID = t.ID
    LEFT JOIN PM_Supplier su ON su.SupplierID = g.SupplierID
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = g.StockCodeID
    LEFT JOIN PM_ConsignmentItems ci ON ci.ConsignmentItemID = g.ConsignmentItemID
    LEFT JOIN PM_Consignment c ON c.ConsignmentID = ci.ConsignmentID
   WHERE t.UserID = pKey AND t.Kind = 'I' AND g.RecordStatus < 201
   ORDER BY g.DateArrived, g.Barcode;
END//

CREATE OR REPLACE PROCEDURE TRC_Allocation(pKey INT)
BEGIN
  SELECT c.ConsignmentNo, a.AllocationNo, a.HarvestDate, ug.GroupName, fld.FieldName, fc.Variety, fc.CropBlock,
         hi.Quantity, hi.TotalUnits, hi.TotalPallets
    FROM TEMP_Trace t
    JOIN PM_HarvestAllocation a ON a.ConsignmentItemID = t.ID AND a.RecordStatus < 201
    JOIN PM_HarvestAllocationItems hi ON hi.HarvestAllocationID = a.HarvestAllocationID AND hi.RecordStatus < 201
    JOIN CW_FieldCropping fc ON fc.PMFieldCroppingGUID = hi.PMFieldCroppingGUID
    JOIN TEMP_Trace tf ON tf.UserID = pKey AND tf.Kind = 'F' AND tf.ID = fc.PMFieldCroppingID
    LEFT JOIN CW_Field fld ON fld.PMFieldID = fc.PMFieldID
    LEFT JOIN PM_UserGroup ug ON ug.UserGroupID = a.UserGroupID
    LEFT JOIN PM_ConsignmentItems ci ON ci.ConsignmentItemID = a.ConsignmentItemID
    LEFT JOIN PM_Consignment c ON c.ConsignmentID = ci.ConsignmentID
   WHERE t.UserID = pKey AND t.Kind = 'C'
   ORDER BY a.HarvestDate, c.ConsignmentNo, hi.HarvestOrder;
END//

-- Column 0 is the cropping ID: frmTraceSalesOrder.btnTraceCrops opens frmTraceCrop with it.
CREATE OR REPLACE PROCEDURE TRC_FieldDetails(pKey INT)
BEGIN
  SELECT fc.PMFieldCroppingID, fa.FarmerName, fm.FarmName, fld.FieldName, cr.Crop, fc.Variety, fc.Split, fc.CropBlock,
         fc.DrillDate, fc.HarvestDate
    FROM TEMP_Trace t JOIN CW_FieldCropping fc ON fc.PMFieldCroppingID = t.ID
    LEFT JOIN CW_Field fld ON fld.PMFieldID = fc.PMFieldID
    LEFT JOIN CW_Farmer fa ON fa.PMFarmerID = fld.PMFarmerID
    LEFT JOIN CW_Farm fm ON fm.PMFarmID = fld.PMFarmID
    LEFT JOIN CW_Crop cr ON cr.CropCode = fc.CropCode
   WHERE t.UserID = pKey AND t.Kind = 'F'
   ORDER BY fld.FieldName, fc.DrillDate;
END//

CREATE OR REPLACE PROCEDURE TRC_Applications(pKey INT)
BEGIN
  SELECT fld.FieldName, fc.Variety, fc.CropBlock, ap.ApplicationDate, ap.ApplicationType, ap.Product, ap.Rate,
         ap.UnitName, ap.Operator
    FROM TEMP_Trace t JOIN CW_FieldCropping fc ON fc.PMFieldCroppingID = t.ID
    JOIN CW_FieldApplication ap ON ap.PMFieldCroppingID = fc.PMFieldCroppingID
    LEFT JOIN CW_Field fld ON fld.PMFieldID = fc.PMFieldID
   WHERE t.UserID = pKey AND t.Kind = 'F'
   ORDER BY fld.FieldName, ap.ApplicationDate;
END//

CREATE OR REPLACE PROCEDURE TRC_ArrivalQA(pKey INT)
BEGIN
  SELECT DISTINCT qs.Barcode, q.DateEntered, qs.GRN, su.SupplierName, q.SampleSize, q.UsableSize, q.QAFlag
    FROM PM_ArrivalQACheckStock qs
    JOIN PM_ArrivalQACheck q ON q.ArrivalQAID = qs.ArrivalQAID AND q.RecordStatus < 201
    LEFT JOIN PM_Supplier su ON su.SupplierID = qs.SupplierID
   WHERE qs.RecordStatus < 201
     AND (qs.Barcode IN (SELECT g.Barcode FROM TEMP_Trace t JOIN PM_GoodsIntake g ON g.GoodsIntakeID = t.ID
                          WHERE t.UserID = pKey AND t.Kind = 'I')
          OR qs.ConsignmentItemID IN (SELECT t.ID FROM TEMP_Trace t WHERE t.UserID = pKey AND t.Kind = 'C'))
   ORDER BY q.DateEntered;
END//

CREATE OR REPLACE PROCEDURE TRC_QAActions(pKey INT)
BEGIN
  SELECT b.Barcode, qa.ActionDate, a.QAAction, qa.StockQuantity, qa.StockPercentage, qa.Comments
    FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
    JOIN PM_StockBatchQAAction qa ON qa.StockBatchID = b.StockBatchID AND qa.RecordStatus < 201
    LEFT JOIN APP_QAAction a ON a.QAActionID = qa.QAActionID
   WHERE t.UserID = pKey AND t.Kind = 'B'
   ORDER BY qa.ActionDate;
END//

-- Movements of the set's batches of the given sources (adjustments 10/11, rejects 8).
CREATE OR REPLACE PROCEDURE TRC_Movements(pKey INT, pSources VARCHAR(50))
BEGIN
  SELECT b.Barcode, m.MovementDate, sc.StockCode, sc.Description, ms.Movement, m.Quantity, m.NetWeight, m.Comments
    FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
    JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
    JOIN PM_StockBatchMovements m ON m.StockItemID = bi.StockItemID AND m.RecordStatus < 201
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
    LEFT JOIN APP_MovementSources ms ON ms.MovementTypeID = m.MovementSource
   WHERE t.UserID = pKey AND t.Kind = 'B' AND FIND_IN_SET(m.MovementSource, pSources) > 0
   ORDER BY m.MovementDate;
END//

CREATE OR REPLACE PROCEDURE TRC_ProductionIn(pKey INT)
BEGIN
  SELECT b.Barcode, IFNULL(j.ProductionNo, LPAD(j.ProductionJobID, 6, '0')) AS ProductionNo, j.JobRef, pin.DateIn,
         sc.StockCode, sc.Description, pin.Quantity, pin.NetWeight
    FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
    JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
    JOIN PM_ProductionJobInput pin ON pin.StockItemID = bi.StockItemID AND pin.RecordStatus < 201
    LEFT JOIN PM_ProductionJob j ON j.ProductionJobID = pin.ProductionJobID
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
   WHERE t.UserID = pKey AND t.Kind = 'B'
   ORDER BY pin.DateIn, b.Barcode;
END//

CREATE OR REPLACE PROCEDURE TRC_ProductionOut(pKey INT)
BEGIN
  SELECT po.Barcode, IFNULL(j.ProductionNo, LPAD(j.ProductionJobID, 6, '0')) AS ProductionNo, j.JobRef, po.DateOut,
         sc.StockCode, sc.Description, po.ItemCount, po.NetWeight
    FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
    JOIN PM_ProductionJobOutput po ON po.Barcode = b.Barcode AND po.RecordStatus < 201
    LEFT JOIN PM_ProductionJob j ON j.ProductionJobID = po.ProductionJobID
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = po.StockCodeID
   WHERE t.UserID = pKey AND t.Kind = 'B'
   ORDER BY po.DateOut, po.Barcode;
END//

CREATE OR REPLACE PROCEDURE TRC_Dispatch(pKey INT)
BEGIN
  SELECT b.Barcode, d.GDN, d.DispatchDate, cu.CustomerName, so.OrderNo, so.OrderRef, sc.StockCode, sc.Description,
         di.Quantity, di.NetWeight
    FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
    JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
    JOIN PM_DispatchItems di ON di.StockItemID = bi.StockItemID AND di.RecordStatus < 201
    JOIN PM_Dispatch d ON d.DispatchID = di.DispatchID AND d.RecordStatus < 201
    LEFT JOIN PM_Customer cu ON cu.CustomerID = d.CustomerID
    LEFT JOIN PM_SalesOrderItems si ON si.SalesItemID = di.SalesItemID
    LEFT JOIN PM_SalesOrder so ON so.SalesOrderID = si.SalesOrderID
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
   WHERE t.UserID = pKey AND t.Kind = 'B'
   ORDER BY d.DispatchDate, d.GDN, b.Barcode;
END//

CREATE OR REPLACE PROCEDURE TRC_OrderAllocation(pKey INT)
BEGIN
  SELECT b.Barcode, so.OrderNo, so.OrderRef, cu.CustomerName, sc.StockCode, sc.Description, sa.Quantity, sa.DateAllocated
    FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
    JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
    JOIN PM_StockBatchAllocation sa ON sa.StockItemID = bi.StockItemID AND sa.RecordStatus < 201
    LEFT JOIN PM_SalesOrderItems si ON si.SalesItemID = sa.SalesItemID
    LEFT JOIN PM_SalesOrder so ON so.SalesOrderID = si.SalesOrderID
    LEFT JOIN PM_Customer cu ON cu.CustomerID = so.CustomerID
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
   WHERE t.UserID = pKey AND t.Kind = 'B'
   ORDER BY sa.DateAllocated;
END//

-- The report of a trace set: one row per event, grouped by section (intake, production in/out, dispatch).
CREATE OR REPLACE PROCEDURE TRC_Report(pKey INT, pTitle VARCHAR(1000))
BEGIN
  SELECT * FROM (
    SELECT pTitle AS TraceTitle, 1 AS SectionOrder, 'Goods intake' AS Section, g.Barcode, g.DateArrived AS EventDate,
           sc.StockCode, sc.Description, c.ConsignmentNo AS Reference, su.SupplierName AS Party, g.ItemCount AS Quantity,
           g.NetWeight
      FROM TEMP_Trace t JOIN PM_GoodsIntake g ON g.GoodsIntakeID = t.ID
      LEFT JOIN PM_Supplier su ON su.SupplierID = g.SupplierID
      LEFT JOIN PM_StockCode sc ON sc.StockCodeID = g.StockCodeID
      LEFT JOIN PM_ConsignmentItems ci ON ci.ConsignmentItemID = g.ConsignmentItemID
      LEFT JOIN PM_Consignment c ON c.ConsignmentID = ci.ConsignmentID
     WHERE t.UserID = pKey AND t.Kind = 'I'
    UNION ALL
    SELECT pTitle, 2, 'Production input', b.Barcode, pin.DateIn, sc.StockCode, sc.Description,
           IFNULL(j.ProductionNo, LPAD(j.ProductionJobID, 6, '0')), j.JobRef, pin.Quantity, pin.NetWeight
      FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
      JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
      JOIN PM_ProductionJobInput pin ON pin.StockItemID = bi.StockItemID AND pin.RecordStatus < 201
      LEFT JOIN PM_ProductionJob j ON j.ProductionJobID = pin.ProductionJobID
      LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
     WHERE t.UserID = pKey AND t.Kind = 'B'
    UNION ALL
    SELECT pTitle, 3, 'Production output', po.Barcode, po.DateOut, sc.StockCode, sc.Description,
           IFNULL(j.ProductionNo, LPAD(j.ProductionJobID, 6, '0')), j.JobRef, po.ItemCount, po.NetWeight
      FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
      JOIN PM_ProductionJobOutput po ON po.Barcode = b.Barcode AND po.RecordStatus < 201
      LEFT JOIN PM_ProductionJob j ON j.ProductionJobID = po.ProductionJobID
      LEFT JOIN PM_StockCode sc ON sc.StockCodeID = po.StockCodeID
     WHERE t.UserID = pKey AND t.Kind = 'B'
    UNION ALL
    SELECT pTitle, 4, 'Dispatch', b.Barcode, d.DispatchDate, sc.StockCode, sc.Description, d.GDN, cu.CustomerName,
           di.Quantity, di.NetWeight
      FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
      JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID
      JOIN PM_DispatchItems di ON di.StockItemID = bi.StockItemID AND di.RecordStatus < 201
      JOIN PM_Dispatch d ON d.DispatchID = di.DispatchID AND d.RecordStatus < 201
      LEFT JOIN PM_Customer cu ON cu.CustomerID = d.CustomerID
      LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
     WHERE t.UserID = pKey AND t.Kind = 'B') r
   ORDER BY r.SectionOrder, r.EventDate, r.Barcode;
END//

-- ---------------------------------------------------------------- frmTraceBarcode (by barcode, then by batch)
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeLabel(Barcode VARCHAR(50))
BEGIN
  SELECT b.Barcode, sc.StockCode, sc.Description, su.SupplierName, l.LocationName, q.QAStatus, b.DateAdded,
         si.UseByDate, si.TotalQuantity AS Quantity, si.UnitName, si.TotalWeight AS NetWeight, b.BatchRef,
         b.DateClosed
    FROM PM_StockBatch b
    LEFT JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(x.StockItemID) FROM PM_StockBatchItems x
                                                    WHERE x.StockBatchID = b.StockBatchID AND x.RecordStatus < 201)
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = si.StockCodeID
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN PM_Location l ON l.LocationID = b.LocationID
    LEFT JOIN APP_QAStatus q ON q.QAStatusID = b.QAStatus
   WHERE b.Barcode = Barcode AND b.RecordStatus < 201;
END//

-- A packaging (PKC) batch: what it holds and how much of it is left.
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeLabelPackage(Barcode VARCHAR(50))
BEGIN
  SELECT b.Barcode, sc.StockCode, sc.Description, su.SupplierName, b.BatchRef, l.LocationName, b.DateAdded,
         si.TotalQuantity AS QuantityRemaining, si.UnitName, b.DateClosed
    FROM PM_StockBatch b
    LEFT JOIN VW_StockItems si ON si.StockItemID = (SELECT MIN(x.StockItemID) FROM PM_StockBatchItems x
                                                    WHERE x.StockBatchID = b.StockBatchID AND x.RecordStatus < 201)
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = si.StockCodeID
    LEFT JOIN PM_Supplier su ON su.SupplierID = si.SupplierID
    LEFT JOIN PM_Location l ON l.LocationID = b.LocationID
   WHERE b.Barcode = Barcode AND b.RecordStatus < 201;
END//

-- Rows ordered by stock code (column 0, the grid's groups); column 3 the quantity it sums.
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeMovements(Barcode VARCHAR(50))
BEGIN
  SELECT sc.StockCode, m.MovementDate, IFNULL(ms.Movement, CAST(m.MovementSource AS CHAR)) AS Movement, m.Quantity,
         m.NetWeight, m.MovementRef, u.UserName
    FROM PM_StockBatch b
    JOIN PM_StockBatchItems bi ON bi.StockBatchID = b.StockBatchID AND bi.RecordStatus < 201
    JOIN PM_StockBatchMovements m ON m.StockItemID = bi.StockItemID AND m.RecordStatus < 201
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
    LEFT JOIN APP_MovementSources ms ON ms.MovementTypeID = m.MovementSource
    LEFT JOIN PM_User u ON u.UserID = m.UserID
   WHERE b.Barcode = Barcode AND b.RecordStatus < 201
   ORDER BY sc.StockCode, m.MovementDate, m.StockMovementID;
END//

-- The stock codes the batch was made from (the batches back along the trace), grouped by stock code.
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeSourceStockCodes(Barcode VARCHAR(50))
BEGIN
  DECLARE vID INT DEFAULT NULL;
  SELECT MIN(b.StockBatchID) INTO vID FROM PM_StockBatch b WHERE b.Barcode = Barcode AND b.RecordStatus < 201;
  CALL TRC_FillBatch(IFNULL(vID, 0));
  SELECT sc.StockCode, sc.Description, sb.Barcode, su.SupplierName, sb.DateAdded
    FROM TEMP_Trace t JOIN PM_StockBatch sb ON sb.StockBatchID = t.ID
    JOIN PM_StockBatchItems bi ON bi.StockBatchID = sb.StockBatchID AND bi.RecordStatus < 201
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
    LEFT JOIN PM_Supplier su ON su.SupplierID = bi.SupplierID
   WHERE t.UserID = -IFNULL(vID, 0) AND t.Kind = 'B' AND t.Direction = -1
   ORDER BY sc.StockCode, sb.Barcode;
END//

-- Column 1 is the linked barcode (a double-click traces it).
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeLinked(StockBatchID INT)
BEGIN
  CALL TRC_FillBatch(StockBatchID);
  SELECT IF(t.Direction < 0, 'Source', 'Used in') AS Link, b.Barcode, sc.StockCode, sc.Description, b.DateAdded
    FROM TEMP_Trace t JOIN PM_StockBatch b ON b.StockBatchID = t.ID
    LEFT JOIN PM_StockBatchItems bi ON bi.StockItemID = (SELECT MIN(x.StockItemID) FROM PM_StockBatchItems x
                                                         WHERE x.StockBatchID = b.StockBatchID)
    LEFT JOIN PM_StockCode sc ON sc.StockCodeID = bi.StockCodeID
   WHERE t.UserID = -StockBatchID AND t.Kind = 'B' AND t.Direction <> 0
   ORDER BY t.Direction, b.DateAdded, b.Barcode;
END//

CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeDispatch(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_Dispatch(-StockBatchID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeOrderAllocation(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_OrderAllocation(-StockBatchID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeProductionOut(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_ProductionOut(-StockBatchID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeProductionIn(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_ProductionIn(-StockBatchID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeQA(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_QAActions(-StockBatchID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeAdjustments(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_Movements(-StockBatchID, '10,11'); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeRejects(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_Movements(-StockBatchID, '8'); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeIntake(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_Intake(-StockBatchID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeAllocation(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_Allocation(-StockBatchID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeFieldDetails(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_FieldDetails(-StockBatchID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_BarcodeFieldHistory(StockBatchID INT) BEGIN CALL TRC_FillBatch(StockBatchID); CALL TRC_Applications(-StockBatchID); END//

CREATE OR REPLACE PROCEDURE RPT_Trace_Barcode(StockBatchID INT, UserID INT)
BEGIN
  DECLARE vTitle VARCHAR(1000);
  SELECT CONCAT('Barcode ', b.Barcode) INTO vTitle FROM PM_StockBatch b WHERE b.StockBatchID = StockBatchID;
  CALL TRC_FillBatch(StockBatchID);
  CALL TRC_Report(-StockBatchID, vTitle);
END//

-- ---------------------------------------------------------------- frmTraceConsignment
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentAllocation(UserID INT) BEGIN CALL TRC_Allocation(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentFieldDetails(UserID INT) BEGIN CALL TRC_FieldDetails(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentApplications(UserID INT) BEGIN CALL TRC_Applications(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentIntake(UserID INT) BEGIN CALL TRC_Intake(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentArrivalQA(UserID INT) BEGIN CALL TRC_ArrivalQA(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentQAActions(UserID INT) BEGIN CALL TRC_QAActions(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentAdjustments(UserID INT) BEGIN CALL TRC_Movements(UserID, '10,11'); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentProductionIn(UserID INT) BEGIN CALL TRC_ProductionIn(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentProductionOut(UserID INT) BEGIN CALL TRC_ProductionOut(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_ConsignmentDispatch(UserID INT) BEGIN CALL TRC_Dispatch(UserID); END//

CREATE OR REPLACE PROCEDURE RPT_Trace_Consignment(UserID INT)
BEGIN
  DECLARE vTitle VARCHAR(1000);
  SELECT CONCAT('Consignment ', IFNULL(GROUP_CONCAT(DISTINCT c.ConsignmentNo ORDER BY c.ConsignmentNo SEPARATOR ', '), ''))
    INTO vTitle
    FROM TEMP_Selected s JOIN PM_ConsignmentItems ci ON ci.ConsignmentItemID = s.SelectedID
    JOIN PM_Consignment c ON c.ConsignmentID = ci.ConsignmentID
   WHERE s.UserID = UserID;
  CALL TRC_Report(UserID, vTitle);
END//

-- ---------------------------------------------------------------- frmTraceCrop
CREATE OR REPLACE PROCEDURE QRY_Trace_CropApplications(UserID INT) BEGIN CALL TRC_Applications(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_CropAllocation(UserID INT) BEGIN CALL TRC_Allocation(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_CropIntake(UserID INT) BEGIN CALL TRC_Intake(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_CropArrivalQA(UserID INT) BEGIN CALL TRC_ArrivalQA(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_CropDispatch(UserID INT) BEGIN CALL TRC_Dispatch(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_CropQAActions(UserID INT) BEGIN CALL TRC_QAActions(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_CropProductionIn(UserID INT) BEGIN CALL TRC_ProductionIn(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_CropProductionOut(UserID INT) BEGIN CALL TRC_ProductionOut(UserID); END//

-- ---------------------------------------------------------------- frmTracePackCode
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_Allocation(UserID INT) BEGIN CALL TRC_Allocation(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_FieldDetails(UserID INT) BEGIN CALL TRC_FieldDetails(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_Applications(UserID INT) BEGIN CALL TRC_Applications(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_Intake(UserID INT) BEGIN CALL TRC_Intake(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_QAActions(UserID INT) BEGIN CALL TRC_QAActions(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_Adjustments(UserID INT) BEGIN CALL TRC_Movements(UserID, '10,11'); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_ProductionIn(UserID INT) BEGIN CALL TRC_ProductionIn(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_ProductionOut(UserID INT) BEGIN CALL TRC_ProductionOut(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_PackCode_Dispatch(UserID INT) BEGIN CALL TRC_Dispatch(UserID); END//

-- ---------------------------------------------------------------- frmTraceSalesOrder
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderDispatch(UserID INT) BEGIN CALL TRC_Dispatch(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderArrivalQA(UserID INT) BEGIN CALL TRC_ArrivalQA(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderIntake(UserID INT) BEGIN CALL TRC_Intake(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderHarvest(UserID INT) BEGIN CALL TRC_Allocation(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderProductionOut(UserID INT) BEGIN CALL TRC_ProductionOut(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderProductionIn(UserID INT) BEGIN CALL TRC_ProductionIn(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderQAActions(UserID INT) BEGIN CALL TRC_QAActions(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderFieldDetails(UserID INT) BEGIN CALL TRC_FieldDetails(UserID); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderAdjustments(UserID INT) BEGIN CALL TRC_Movements(UserID, '10,11'); END//
CREATE OR REPLACE PROCEDURE QRY_Trace_OrderFieldHistory(UserID INT) BEGIN CALL TRC_Applications(UserID); END//

CREATE OR REPLACE PROCEDURE RPT_Trace_Order(UserID INT)
BEGIN
  DECLARE vTitle VARCHAR(1000);
  SELECT CONCAT('Sales order ', IFNULL(GROUP_CONCAT(DISTINCT IFNULL(so.OrderNo, so.SalesOrderID) SEPARATOR ', '), ''))
    INTO vTitle
    FROM TEMP_Selected s JOIN PM_SalesOrderItems si ON si.SalesItemID = s.SelectedID
    JOIN PM_SalesOrder so ON so.SalesOrderID = si.SalesOrderID
   WHERE s.UserID = UserID;
  CALL TRC_Report(UserID, vTitle);
END//

DELIMITER ;
