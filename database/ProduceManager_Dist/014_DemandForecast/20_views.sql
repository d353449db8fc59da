-- 014 Demand Forecast: views.

-- Each setup row beside the row of the same harvest week of every other region / stock code, whose fields carry a
-- Copy_ prefix: frmDemandConfig copies one setup onto the checked ones by updating the plain columns from the
-- Copy_ columns, filtered on Copy_StockCodeID and Copy_RegionID.
CREATE OR REPLACE VIEW VW_DemandSetupCopy AS
  SELECT d.DemandSetupID, d.RegionID, d.StockCodeID, d.HarvestWeek, d.CropDuration, d.PlantDuration, d.HarvestPer,
         d.DrillWidth, d.PlantDensity, d.DefaultYield, d.YieldPerUnit, d.UnitID, d.WastePer, d.HarvestDuration,
         d.PlantLossPer, d.CountPerTray, d.BedWidth, d.Updated,
         c.RegionID AS Copy_RegionID, c.StockCodeID AS Copy_StockCodeID, c.CropDuration AS Copy_CropDuration,
         c.PlantDuration AS Copy_PlantDuration, c.HarvestPer AS Copy_HarvestPer, c.DrillWidth AS Copy_DrillWidth,
         c.PlantDensity AS Copy_PlantDensity, c.DefaultYield AS Copy_DefaultYield, c.YieldPerUnit AS Copy_YieldPerUnit,
         c.UnitID AS Copy_UnitID, c.WastePer AS Copy_WastePer, c.HarvestDuration AS Copy_HarvestDuration,
         c.PlantLossPer AS Copy_PlantLossPer, c.CountPerTray AS Copy_CountPerTray, c.BedWidth AS Copy_BedWidth
    FROM PM_DemandSetup d INNER JOIN PM_DemandSetup c ON c.HarvestWeek = d.HarvestWeek;

-- The demand growth-curve chart: per drill week the longest and shortest crop duration and the average yield.
CREATE OR REPLACE VIEW VW_TEMP_DemandGC AS
  SELECT UserID, DrillWeek, MAX(DaysToHarvest) AS MaxDays, MIN(DaysToHarvest) AS MinDays, AVG(DefaultYield) AS AvgYield
    FROM TEMP_DemandGC WHERE DrillWeek IS NOT NULL
   GROUP BY UserID, DrillWeek;

CREATE OR REPLACE VIEW VW_TEMP_SupplierDemandGC AS
  SELECT t.*, s.StockCode, s.Description FROM TEMP_SupplierDemandGC t LEFT JOIN PM_StockCode s ON s.StockCodeID = t.StockCodeID;

-- The supplier growth-curve chart: per drill week the crop duration and the area to drill or plant.
CREATE OR REPLACE VIEW VW_TEMP_SupplierDemandGCGraph AS
  SELECT UserID, DrillWeek, MAX(DaysToHarvest) AS CropDuration, SUM(AreaReq) AS AreaPlanted
    FROM TEMP_SupplierDemandGC WHERE DrillWeek IS NOT NULL AND QuantityReq > 0
   GROUP BY UserID, DrillWeek;

-- CropWalker fields with their areas (every CW_Field column), and each field's croppings with the crop's name and
-- the area cropped (the field allocation's history panel and the areas it subtracts).
CREATE OR REPLACE VIEW VW_CW_Field AS SELECT * FROM CW_Field;
CREATE OR REPLACE VIEW VW_CW_FieldCroppingDetails AS
  SELECT fc.PMFieldCroppingID, fc.PMFieldCroppingGUID, fc.PMFieldID, c.Crop, fc.Variety, fc.DrillDate, fc.HarvestDate,
         fc.Split, fc.CropBlock, fc.Area
    FROM CW_FieldCropping fc LEFT JOIN CW_Crop c ON c.CropCode = fc.CropCode;
