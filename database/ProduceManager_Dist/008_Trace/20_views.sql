-- 008 frmTracePackCode: the production job lines it lists to trace (by the trace code's finish date, or by stock
-- code and DU date); ID columns are hidden by the screen, ProductionLineID goes to TEMP_Selected.
CREATE OR REPLACE VIEW VW_ProductionJobLines AS
  SELECT l.ProductionLineID, l.ProductionJobID, IFNULL(j.ProductionNo, LPAD(j.ProductionJobID, 6, '0')) AS ProductionNo,
         j.JobRef, loc.LocationName, l.StockCodeID, s.StockCode, s.Description, l.Quantity, l.DUDate, l.StartTime,
         l.FinishTime
    FROM PM_ProductionJobLine l
    JOIN PM_ProductionJob j ON j.ProductionJobID = l.ProductionJobID
    LEFT JOIN PM_StockCode s ON s.StockCodeID = l.StockCodeID
    LEFT JOIN PM_Location loc ON loc.LocationID = l.LocationID
   WHERE l.RecordStatus < 201 AND j.RecordStatus < 201;
