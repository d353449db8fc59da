-- 018 Production: views. VW_ProductionJob is production's own (021 creates a smaller one only when missing);
-- the goods intake view is created only when missing.

-- Live jobs with the site, the raw stock code, the team and the first start / last finish of their lines.
-- ProductionNo is the job number when none was given.
CREATE OR REPLACE VIEW VW_ProductionJob AS
  SELECT j.ProductionJobID, j.LocationID, l.LocationName, j.JobRef,
         IFNULL(j.ProductionNo, LPAD(j.ProductionJobID, 6, '0')) AS ProductionNo,
         j.StartTime, j.FinishTime, j.StockCodeID, s.StockCode, s.Description, g.GroupName, j.JobStatus,
         j.CustomerID, j.Quantity, j.Priority
    FROM PM_ProductionJob j
    LEFT JOIN PM_Location l ON l.LocationID = j.LocationID
    LEFT JOIN PM_StockCode s ON s.StockCodeID = j.StockCodeID
    LEFT JOIN PM_UserGroup g ON g.UserGroupID = j.UserGroupID
   WHERE j.RecordStatus < 201;

-- Live goods intakes with the field cropping they were harvested from (frmPrintFieldProduction's selections).
CREATE VIEW IF NOT EXISTS VW_GoodsIntake AS
  SELECT g.GoodsIntakeID, g.Barcode, g.SupplierID, g.StockCodeID, g.PMFieldCroppingGUID, g.ItemCount,
         g.UnitQuantity, g.NetWeight, g.DateArrived
    FROM PM_GoodsIntake g WHERE g.RecordStatus < 201;


-- The batches that went into an output made without a job ("time production", clsStockBatch.AddSourceProductionData):
-- stock booked in without a job onto the output's production line the same day, before the output.
CREATE VIEW IF NOT EXISTS VW_Production_Barcode_Time AS
  SELECT o.ProductionOutputID, i.DateIn, b.Barcode AS SourceBarcode
    FROM PM_ProductionJobOutput o
    JOIN PM_ProductionJobInput i ON i.ProductionJobID IS NULL AND i.RecordStatus < 201 AND i.LocationID = o.SourceLocationID
                                AND DATE(i.DateIn) = DATE(o.DateOut) AND i.DateIn <= o.DateOut
    JOIN PM_StockBatchItems bi ON bi.StockItemID = i.StockItemID
    JOIN PM_StockBatch b ON b.StockBatchID = bi.StockBatchID
   WHERE o.ProductionJobID IS NULL AND o.RecordStatus < 201;
