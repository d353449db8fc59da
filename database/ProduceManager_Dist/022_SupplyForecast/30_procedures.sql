-- 022 Supply Forecast: procedures. Weeks are ISO weeks (Monday start, WEEK(d, 3)), as SystemFunctions.GetWeekNo
-- counts them. Parameters keep the code's names without @, so every column below is qualified by its table.
-- A DateTo the screens send as a date alone counts the whole of that day.
DELIMITER //

-- The setup weeks of one stock code in one region (frmSupplyConfig edit grid): SupplySetupID first (the key),
-- DrillWeek second (the other fixed column), then the editable fields.
CREATE OR REPLACE PROCEDURE QRY_SupplySetup(IN StockCodeID INT, IN RegionID INT)
BEGIN
  SELECT s.SupplySetupID, s.DrillWeek, s.CropDuration, s.HarvestDuration, s.PlantDensity, s.HarvestPer, s.WastePer,
         s.UnitID, s.YieldPerUnit, s.DefaultYield
    FROM PM_SupplySetup s
   WHERE s.StockCodeID = StockCodeID AND s.RegionID = RegionID
   ORDER BY s.DrillWeek;
END //

-- The setups of the checked stock codes (TEMP_Selected), regions (TEMP_SelectedNodes) and weeks (TEMP_WeekNos
-- Selected) take the values, and the harvest split, of the same drill week of the chosen stock code and region.
CREATE OR REPLACE PROCEDURE UP_SupplySetupCopy(IN CopyRegionID INT, IN CopyStockCodeID INT, IN UserID INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS tmp_SupplyCopy;
  CREATE TEMPORARY TABLE tmp_SupplyCopy AS
    SELECT t.SupplySetupID AS TargetID, c.SupplySetupID AS SourceID
      FROM PM_SupplySetup t JOIN PM_SupplySetup c ON c.DrillWeek = t.DrillWeek
     WHERE c.RegionID = CopyRegionID AND c.StockCodeID = CopyStockCodeID AND t.SupplySetupID <> c.SupplySetupID
       AND t.StockCodeID IN (SELECT x.SelectedID FROM TEMP_Selected x WHERE x.UserID = UserID)
       AND t.RegionID IN (SELECT n.SelectedID FROM TEMP_SelectedNodes n WHERE n.UserID = UserID)
       AND t.DrillWeek IN (SELECT w.WeekNo FROM TEMP_WeekNos w WHERE w.UserID = UserID AND w.Selected = 1);
  UPDATE PM_SupplySetup t JOIN tmp_SupplyCopy m ON m.TargetID = t.SupplySetupID
         JOIN PM_SupplySetup c ON c.SupplySetupID = m.SourceID
     SET t.CropDuration = c.CropDuration, t.HarvestDuration = c.HarvestDuration, t.PlantDensity = c.PlantDensity,
         t.HarvestPer = c.HarvestPer, t.WastePer = c.WastePer, t.UnitID = c.UnitID, t.YieldPerUnit = c.YieldPerUnit,
         t.DefaultYield = c.DefaultYield, t.Updated = NOW(3);
  UPDATE PM_SupplySetupHarvest h JOIN tmp_SupplyCopy m ON m.TargetID = h.SupplySetupID
     SET h.RecordStatus = 201, h.Updated = NOW(3) WHERE h.RecordStatus < 201;
  INSERT INTO PM_SupplySetupHarvest (SupplySetupID, DayFrom, DayTo, HarvestPer, Updated)
  SELECT m.TargetID, h.DayFrom, h.DayTo, h.HarvestPer, NOW(3)
    FROM tmp_SupplyCopy m JOIN PM_SupplySetupHarvest h ON h.SupplySetupID = m.SourceID AND h.RecordStatus < 201;
  DROP TEMPORARY TABLE tmp_SupplyCopy;
END //

-- The setups of the checked stock codes, regions and weeks take the demand setup's growth (TEMP_DemandGC, filled by
-- APP_TEMP_DemandGC for the same selection): per drill week the crop duration, harvest and yield that demand
-- drills for.
CREATE OR REPLACE PROCEDURE UP_SupplySetupCopyDemand(IN UserID INT)
BEGIN
  UPDATE PM_SupplySetup t
    JOIN (SELECT g.StockCodeID, g.RegionID, g.DrillWeek, MAX(g.DaysToHarvest) AS CropDuration,
                 MAX(g.HarvestDuration) AS HarvestDuration, MAX(g.HarvestPer) AS HarvestPer, MAX(g.WastePer) AS WastePer,
                 MAX(g.UnitID) AS UnitID, MAX(g.YieldPerUnit) AS YieldPerUnit, MAX(g.DefaultYield) AS DefaultYield
            FROM TEMP_DemandGC g WHERE g.UserID = UserID AND g.DrillWeek IS NOT NULL
           GROUP BY g.StockCodeID, g.RegionID, g.DrillWeek) d
      ON d.StockCodeID = t.StockCodeID AND d.RegionID = t.RegionID AND d.DrillWeek = t.DrillWeek
     SET t.CropDuration = d.CropDuration, t.HarvestDuration = d.HarvestDuration, t.HarvestPer = d.HarvestPer,
         t.WastePer = d.WastePer, t.UnitID = d.UnitID, t.YieldPerUnit = d.YieldPerUnit, t.DefaultYield = d.DefaultYield,
         t.Updated = NOW(3)
   WHERE t.StockCodeID IN (SELECT x.SelectedID FROM TEMP_Selected x WHERE x.UserID = UserID)
     AND t.RegionID IN (SELECT n.SelectedID FROM TEMP_SelectedNodes n WHERE n.UserID = UserID)
     AND t.DrillWeek IN (SELECT w.WeekNo FROM TEMP_WeekNos w WHERE w.UserID = UserID AND w.Selected = 1);
END //

-- The harvest split of the previous drill week (same stock code and region) replaces that of this setup row, or
-- with CopyToAll that of this and every later drill week.
CREATE OR REPLACE PROCEDURE APP_CopySupplySetupHarvest(IN SupplySetupID INT, IN CopyToAll BOOLEAN)
BEGIN
  DECLARE vSource INT;
  DROP TEMPORARY TABLE IF EXISTS tmp_HarvestCopy;
  CREATE TEMPORARY TABLE tmp_HarvestCopy AS
    SELECT t.SupplySetupID AS TargetID
      FROM PM_SupplySetup s JOIN PM_SupplySetup t ON t.StockCodeID = s.StockCodeID AND t.RegionID = s.RegionID
     WHERE s.SupplySetupID = SupplySetupID
       AND (t.SupplySetupID = s.SupplySetupID OR (CopyToAll AND t.DrillWeek > s.DrillWeek));
  SELECT p.SupplySetupID INTO vSource
    FROM PM_SupplySetup s JOIN PM_SupplySetup p ON p.StockCodeID = s.StockCodeID AND p.RegionID = s.RegionID
                                               AND p.DrillWeek = s.DrillWeek - 1
   WHERE s.SupplySetupID = SupplySetupID LIMIT 1;
  IF vSource IS NOT NULL THEN
    UPDATE PM_SupplySetupHarvest h JOIN tmp_HarvestCopy m ON m.TargetID = h.SupplySetupID
       SET h.RecordStatus = 201, h.Updated = NOW(3) WHERE h.RecordStatus < 201;
    INSERT INTO PM_SupplySetupHarvest (SupplySetupID, DayFrom, DayTo, HarvestPer, Updated)
    SELECT m.TargetID, h.DayFrom, h.DayTo, h.HarvestPer, NOW(3)
      FROM tmp_HarvestCopy m JOIN PM_SupplySetupHarvest h ON h.SupplySetupID = vSource AND h.RecordStatus < 201;
  END IF;
  DROP TEMPORARY TABLE tmp_HarvestCopy;
END //

-- The supply growth curve of one stock code in one region (frmSupplyGrowthCurve): per drill week the days to the
-- start (CropDuration) and end (EndCropDuration) of the harvest and the yields.
CREATE OR REPLACE PROCEDURE QRY_SupplyForecastGC(IN StockCodeID INT, IN RegionID INT, IN UserID INT)
BEGIN
  SELECT s.DrillWeek, s.CropDuration, s.CropDuration + IFNULL(s.HarvestDuration, 0) AS EndCropDuration,
         s.HarvestDuration, s.HarvestPer, s.WastePer, s.YieldPerUnit, u.UnitName, s.DefaultYield
    FROM PM_SupplySetup s LEFT JOIN APP_Unit u ON u.UnitID = s.UnitID
   WHERE s.StockCodeID = StockCodeID AND s.RegionID = RegionID
   ORDER BY s.DrillWeek;
END //

-- Demand allocated to each supplier's fields (014 frmFieldAllocation, PM_DemandAllocatonField) per week: the yield,
-- less waste, of the allocated area by the demand setup of the supplier's region; DateRequired is the harvest date
-- plus the region's lead time, as 014's QRY_DemandAllocationStatus counts it. StockCodeID 0 is every stock code.
CREATE OR REPLACE PROCEDURE QRY_DemandAllocationSupplierIndStockCode(IN StockCodeID INT, IN DateFrom DATETIME(3),
                                                                     IN DateTo DATETIME(3))
BEGIN
  SELECT x.SupplierID, MIN(x.DateRequired) AS DateRequired, WEEK(x.DateRequired, 3) AS WeekRequired,
         ROUND(SUM(x.Quantity), 0) AS TotalQuantity
    FROM (SELECT fi.SupplierID, a.HarvestDate + INTERVAL IFNULL(r.HarvestLeadTime, 0) DAY AS DateRequired,
                 a.TotalArea * IFNULL(ds.DefaultYield, 0) * (1 - IFNULL(ds.WastePer, 0) / 100) AS Quantity
            FROM PM_DemandAllocatonField a
            JOIN VW_CW_Field fl ON fl.PMFieldGUID = a.PMFieldGUID
            JOIN (SELECT f.PMFarmerID, MIN(f.SupplierID) AS SupplierID FROM VW_CW_FarmInfo f GROUP BY f.PMFarmerID) fi
              ON fi.PMFarmerID = fl.PMFarmerID
            JOIN PM_Supplier su ON su.SupplierID = fi.SupplierID
            LEFT JOIN PM_Region r ON r.RegionID = su.RegionID
            LEFT JOIN PM_DemandSetup ds ON ds.StockCodeID = a.StockCodeID AND ds.RegionID = su.RegionID
                                       AND ds.HarvestWeek = WEEK(a.HarvestDate, 3)
           WHERE a.RecordStatus < 201 AND (StockCodeID = 0 OR a.StockCodeID = StockCodeID)) x
   WHERE x.DateRequired >= DateFrom AND x.DateRequired < DATE(DateTo) + INTERVAL 1 DAY
   GROUP BY x.SupplierID, YEARWEEK(x.DateRequired, 3), WEEK(x.DateRequired, 3)
   ORDER BY x.SupplierID, DateRequired;
END //

CREATE OR REPLACE PROCEDURE QRY_DemandAllocationSupplier(IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  CALL QRY_DemandAllocationSupplierIndStockCode(0, DateFrom, DateTo);
END //

-- The supply forecast of each supplier per week: the total yield of the current harvest assessments of its fields,
-- in the week their harvest starts (AssessmentDate). StockCodeID 0 is every stock code.
CREATE OR REPLACE PROCEDURE QRY_SupplyForecastSupplierIndStockCode(IN StockCodeID INT, IN DateFrom DATETIME(3),
                                                                   IN DateTo DATETIME(3))
BEGIN
  SELECT h.SupplierID, MIN(h.AssessmentDate) AS AssessmentDate, WEEK(h.AssessmentDate, 3) AS AssessmentWeek,
         ROUND(SUM(h.TotalAmount), 0) AS TotalAmount
    FROM VW_FieldHarvestAssessmentDetails h
   WHERE h.IsCurrent = 1 AND h.SupplierID IS NOT NULL AND (StockCodeID = 0 OR h.StockCodeID = StockCodeID)
     AND h.AssessmentDate >= DateFrom AND h.AssessmentDate < DATE(DateTo) + INTERVAL 1 DAY
   GROUP BY h.SupplierID, YEARWEEK(h.AssessmentDate, 3), WEEK(h.AssessmentDate, 3)
   ORDER BY h.SupplierID, AssessmentDate;
END //

CREATE OR REPLACE PROCEDURE QRY_SupplyForecastSupplier(IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  CALL QRY_SupplyForecastSupplierIndStockCode(0, DateFrom, DateTo);
END //

-- Customer availability (frmCustomerAvailability) of the customers in TEMP_Selected: per customer, stock code and
-- week (DateRequired is its Monday) the demand forecast (PM_DemandForecast) and the part of it the week's supply
-- forecast (current harvest assessments starting that week) covers. When supply falls short of all customers'
-- demand for the stock code that week it is shared pro rata: demand 60 of 100 with supply 50 gives 30.
CREATE OR REPLACE PROCEDURE QRY_CustomerAvailability(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT d.CustomerID, c.CustomerName, d.StockCodeID, s.StockCode, d.DateRequired, d.TotalQuantity,
         ROUND(LEAST(d.TotalQuantity, IFNULL(sup.Supply, 0) * d.TotalQuantity / NULLIF(tot.Demand, 0)), 0) AS TotalAvailable
    FROM (SELECT f.CustomerID, f.StockCodeID, DATE(f.DateRequired) - INTERVAL WEEKDAY(f.DateRequired) DAY AS DateRequired,
                 SUM(f.Quantity) AS TotalQuantity
            FROM PM_DemandForecast f
           WHERE f.RecordStatus < 201 AND f.DateRequired >= DateFrom AND f.DateRequired < DATE(DateTo) + INTERVAL 1 DAY
             AND f.CustomerID IN (SELECT x.SelectedID FROM TEMP_Selected x WHERE x.UserID = UserID)
           GROUP BY f.CustomerID, f.StockCodeID, 3) d
    JOIN PM_Customer c ON c.CustomerID = d.CustomerID
    JOIN PM_StockCode s ON s.StockCodeID = d.StockCodeID
    LEFT JOIN (SELECT f.StockCodeID, DATE(f.DateRequired) - INTERVAL WEEKDAY(f.DateRequired) DAY AS DateRequired,
                      SUM(f.Quantity) AS Demand
                 FROM PM_DemandForecast f WHERE f.RecordStatus < 201 GROUP BY f.StockCodeID, 2) tot
           ON tot.StockCodeID = d.StockCodeID AND tot.DateRequired = d.DateRequired
    LEFT JOIN (SELECT h.StockCodeID, DATE(h.AssessmentDate) - INTERVAL WEEKDAY(h.AssessmentDate) DAY AS DateRequired,
                      SUM(h.TotalAmount) AS Supply
                 FROM VW_FieldHarvestAssessmentDetails h WHERE h.IsCurrent = 1 GROUP BY h.StockCodeID, 2) sup
           ON sup.StockCodeID = d.StockCodeID AND sup.DateRequired = d.DateRequired
   ORDER BY c.CustomerName, s.StockCode, d.DateRequired;
END //

-- A CropWalker field cropping as frmHarvestAssessment works on it: its key, area, row width, safe harvest dates, crop,
-- seed rate and the stock code its crop is sold as by default.
CREATE OR REPLACE PROCEDURE QRY_Get_CW_FieldCropping(IN PMFieldCroppingID INT)
BEGIN
  SELECT fc.PMFieldCroppingGUID, IFNULL(fc.Area, 0) AS Area, fc.RowWidth, fc.ProposedEHD, fc.EHD, fc.CropCode,
         (SELECT sc.StockCodeID FROM PM_StockCodeCrops sc
           WHERE sc.CropCode = fc.CropCode AND sc.RecordStatus < 201
           ORDER BY sc.DefaultCrop DESC, sc.StockCodeCropID LIMIT 1) AS DefaultStockCodeID,
         fc.SeedRate
    FROM VW_CW_FieldCropping fc
   WHERE fc.PMFieldCroppingID = PMFieldCroppingID;
END //

-- The live assessments of a field cropping, newest first (the current ones and those they replaced).
CREATE OR REPLACE PROCEDURE QRY_FieldHarvestAssessment(IN PMFieldCroppingID INT)
BEGIN
  SELECT h.HarvestAssessmentID, h.AssessmentDate, h.EndDate, h.StockCode, h.GrowthStage, h.QAScore, h.TargetCut,
         h.YieldPerUnit, h.UnitName, h.TotalAmount, h.AssessmentComments, h.Autoforecast, h.IsCurrent, u.UserName,
         h.Updated
    FROM VW_FieldHarvestAssessmentDetails h LEFT JOIN PM_User u ON u.UserID = h.UserID
   WHERE h.PMFieldCroppingID = PMFieldCroppingID
   ORDER BY h.Updated DESC, h.HarvestAssessmentID DESC;
END //

-- The totals row of that list: the cut and yield of the current assessments.
CREATE OR REPLACE PROCEDURE QRY_FieldHarvestAssessmentTotals(IN PMFieldCroppingID INT)
BEGIN
  SELECT SUM(h.TargetCut) AS TargetCut, SUM(h.TotalAmount) AS TotalAmount
    FROM VW_FieldHarvestAssessmentDetails h
   WHERE h.PMFieldCroppingID = PMFieldCroppingID AND h.IsCurrent = 1;
END //

-- The supply setup a field cropping grows by: the stock code's setup of its supplier's region for the week it was
-- drilled.
CREATE OR REPLACE PROCEDURE QRY_SupplySetup_IndField(IN PMFieldCroppingID INT, IN StockCodeID INT)
BEGIN
  SELECT s.SupplySetupID, s.DrillWeek, s.CropDuration, s.HarvestDuration, s.HarvestPer, s.WastePer, s.UnitID,
         s.YieldPerUnit, s.DefaultYield
    FROM VW_CW_FieldCropping fc
    JOIN VW_CW_Field fl ON fl.PMFieldID = fc.PMFieldID
    JOIN VW_CW_FarmInfo fi ON fi.PMFarmerID = fl.PMFarmerID
    JOIN PM_Supplier su ON su.SupplierID = fi.SupplierID
    JOIN PM_SupplySetup s ON s.StockCodeID = StockCodeID AND s.RegionID = su.RegionID
                         AND s.DrillWeek = WEEK(fc.DrillDate, 3)
   WHERE fc.PMFieldCroppingID = PMFieldCroppingID
   LIMIT 1;
END //

DELIMITER ;
