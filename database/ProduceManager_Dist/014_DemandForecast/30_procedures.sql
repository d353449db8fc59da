-- 014 Demand Forecast: procedures. Weeks are ISO weeks (Monday start, WEEK(d, 3)), as SystemFunctions.GetWeekNo
-- counts them; YearRequired is the year the ISO week belongs to. Parameters keep the code's names without @, so
-- every column below is qualified by its table.
DELIMITER //

-- Demand per customer, stock code and week (frmViewDemandForecast). Called as text with two date literals.
CREATE OR REPLACE PROCEDURE QRY_DemandForecastByCustomer(IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT f.CustomerID, c.CustomerName, f.StockCodeID, s.Description, c.ParentCustomerID,
         YEARWEEK(f.DateRequired, 3) DIV 100 AS YearRequired, WEEK(f.DateRequired, 3) AS WeekRequired,
         SUM(f.Quantity) AS TotalQuantity
    FROM PM_DemandForecast f
    JOIN PM_Customer c ON c.CustomerID = f.CustomerID
    JOIN PM_StockCode s ON s.StockCodeID = f.StockCodeID
   WHERE f.RecordStatus < 201 AND f.DateRequired BETWEEN DateFrom AND DateTo
   GROUP BY f.CustomerID, c.CustomerName, f.StockCodeID, s.Description, c.ParentCustomerID, YearRequired, WeekRequired
   ORDER BY c.CustomerName, s.Description, YearRequired, WeekRequired;
END //

CREATE OR REPLACE PROCEDURE QRY_DemandForecastByStockCode(IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT f.StockCodeID, s.Description, f.CustomerID, c.CustomerName,
         YEARWEEK(f.DateRequired, 3) DIV 100 AS YearRequired, WEEK(f.DateRequired, 3) AS WeekRequired,
         SUM(f.Quantity) AS TotalQuantity
    FROM PM_DemandForecast f
    JOIN PM_Customer c ON c.CustomerID = f.CustomerID
    JOIN PM_StockCode s ON s.StockCodeID = f.StockCodeID
   WHERE f.RecordStatus < 201 AND f.DateRequired BETWEEN DateFrom AND DateTo
   GROUP BY f.StockCodeID, s.Description, f.CustomerID, c.CustomerName, YearRequired, WeekRequired
   ORDER BY s.Description, c.CustomerName, YearRequired, WeekRequired;
END //

CREATE OR REPLACE PROCEDURE QRY_DemandForecastByStockGroup(IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT s.StockCodeGroup, f.StockCodeID, s.Description,
         YEARWEEK(f.DateRequired, 3) DIV 100 AS YearRequired, WEEK(f.DateRequired, 3) AS WeekRequired,
         SUM(f.Quantity) AS TotalQuantity
    FROM PM_DemandForecast f
    JOIN PM_StockCode s ON s.StockCodeID = f.StockCodeID
   WHERE f.RecordStatus < 201 AND f.DateRequired BETWEEN DateFrom AND DateTo
   GROUP BY s.StockCodeGroup, f.StockCodeID, s.Description, YearRequired, WeekRequired
   ORDER BY s.StockCodeGroup, s.Description, YearRequired, WeekRequired;
END //

-- The stock codes a customer's weekly demand is entered for: raw (type 1), inspected (2) and final (3) codes as
-- chosen; final codes are those of this customer and, unless only customer-specific ones are asked for, the
-- codes of no customer.
CREATE OR REPLACE PROCEDURE QRY_CustomerStockCodes(IN CustomerID INT, IN ShowRaw BOOLEAN, IN ShowInspected BOOLEAN,
                                                   IN ShowFinal BOOLEAN, IN ShowOnlyCustomerSpecific BOOLEAN)
BEGIN
  SELECT s.StockCodeID, s.StockCode, u.UnitName, s.QuantityPerUnit
    FROM PM_StockCode s LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
   WHERE s.RecordStatus < 201 AND s.Hide = 0
     AND ((ShowRaw AND s.StockTypeID = 1) OR (ShowInspected AND s.StockTypeID = 2)
          OR (ShowFinal AND s.StockTypeID = 3
              AND (s.CustomerID = CustomerID OR (NOT ShowOnlyCustomerSpecific AND s.CustomerID IS NULL))))
   ORDER BY s.StockCode;
END //

-- One customer's demand per stock code and week.
CREATE OR REPLACE PROCEDURE QRY_DemandForecastIndCustomer(IN CustomerID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT f.StockCodeID, WEEK(f.DateRequired, 3) AS WeekRequired, YEARWEEK(f.DateRequired, 3) DIV 100 AS YearRequired,
         SUM(f.Quantity) AS TotalQuantity, SUM(f.UnitQuantity) AS UnitQuantity
    FROM PM_DemandForecast f
   WHERE f.CustomerID = CustomerID AND f.RecordStatus < 201 AND f.DateRequired BETWEEN DateFrom AND DateTo
   GROUP BY f.StockCodeID, YearRequired, WeekRequired
   ORDER BY f.StockCodeID, YearRequired, WeekRequired;
END //

-- A change to demand required from this week to six months ahead asks for MRP to be rerun for the stock code
-- from that week: one pending request per stock code, moved back to the earliest week changed.
CREATE OR REPLACE PROCEDURE UP_DemandForecastChange(IN UserID INT, IN DateRequired DATETIME(3), IN StockCodeID INT)
BEGIN
  DECLARE dFrom DATETIME(3) DEFAULT DATE(DateRequired) - INTERVAL WEEKDAY(DateRequired) DAY;
  IF DateRequired >= CURDATE() - INTERVAL WEEKDAY(CURDATE()) DAY AND DateRequired < CURDATE() + INTERVAL 6 MONTH THEN
    IF EXISTS (SELECT 1 FROM PM_MRPRequests r WHERE r.StockCodeID = StockCodeID AND r.Processed IS NULL) THEN
      UPDATE PM_MRPRequests r SET r.DateFrom = LEAST(r.DateFrom, dFrom), r.UserID = UserID, r.Requested = NOW(3)
       WHERE r.StockCodeID = StockCodeID AND r.Processed IS NULL;
    ELSE
      INSERT INTO PM_MRPRequests (StockCodeID, DateFrom, UserID) VALUES (StockCodeID, dFrom, UserID);
    END IF;
  END IF;
END //

-- The setup weeks of one stock code in one region (frmDemandConfig edit grid): DemandSetupID first (the key),
-- HarvestWeek second (the other fixed column), then the editable PM_DemandSetup fields.
CREATE OR REPLACE PROCEDURE QRY_DemandSetup(IN StockCodeID INT, IN RegionID INT)
BEGIN
  SELECT d.DemandSetupID, d.HarvestWeek, s.Transplanted, d.CropDuration, d.PlantDuration, d.HarvestDuration,
         d.HarvestPer, d.WastePer, d.PlantLossPer, d.CountPerTray, d.DrillWidth, d.BedWidth, d.PlantDensity,
         d.UnitID, d.YieldPerUnit, d.DefaultYield
    FROM PM_DemandSetup d JOIN PM_StockCode s ON s.StockCodeID = d.StockCodeID
   WHERE d.StockCodeID = StockCodeID AND d.RegionID = RegionID
   ORDER BY d.HarvestWeek;
END //

-- The growth curve of the stock code in TEMP_Selected in the region in TEMP_SelectedNodes: for every week whose
-- Monday falls from DateFrom to DateTo, the setup of that harvest week, drilled (sown) CropDuration days before
-- the harvest; a planted crop is planted out PlantDuration days after sowing.
CREATE OR REPLACE PROCEDURE APP_TEMP_DemandGC(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  DECLARE d DATE DEFAULT DATE(DateFrom) - INTERVAL WEEKDAY(DateFrom) DAY;
  DELETE FROM TEMP_DemandGC WHERE TEMP_DemandGC.UserID = UserID;
  IF d < DateFrom THEN SET d = d + INTERVAL 7 DAY; END IF;
  WHILE d <= DateTo DO
    INSERT INTO TEMP_DemandGC (UserID, StockCodeID, RegionID, PlantDate, DrillDate, DrillWeek, DaysToHarvest,
                               HarvestDate, HarvestWeek, HarvestPer, YieldPerUnit, UnitID, WastePer, DefaultYield,
                               HarvestDuration)
    SELECT UserID, ds.StockCodeID, ds.RegionID,
           IF(s.Transplanted AND ds.CropDuration > 0, d - INTERVAL ds.CropDuration DAY + INTERVAL IFNULL(ds.PlantDuration, 0) DAY, NULL),
           IF(ds.CropDuration > 0, d - INTERVAL ds.CropDuration DAY, NULL),
           IF(ds.CropDuration > 0, WEEK(d - INTERVAL ds.CropDuration DAY, 3), NULL),
           ds.CropDuration, d, WEEK(d, 3), ds.HarvestPer, ds.YieldPerUnit, ds.UnitID, ds.WastePer, ds.DefaultYield,
           ds.HarvestDuration
      FROM PM_DemandSetup ds JOIN PM_StockCode s ON s.StockCodeID = ds.StockCodeID
     WHERE ds.HarvestWeek = WEEK(d, 3)
       AND ds.StockCodeID IN (SELECT t.SelectedID FROM TEMP_Selected t WHERE t.UserID = UserID)
       AND ds.RegionID IN (SELECT n.SelectedID FROM TEMP_SelectedNodes n WHERE n.UserID = UserID);
    SET d = d + INTERVAL 7 DAY;
  END WHILE;
END //

-- What the supplier must grow to meet the demand (PM_DemandForecast, DateRequired from DateFrom to DateTo) of the
-- stock codes in TEMP_Selected, by the setup of the supplier's region: the crop is harvested the region's
-- HarvestLeadTime days before the week required and drilled CropDuration days before that. The quantity is grossed
-- up for waste; the area is the quantity over the yield per hectare; metres run along the drill (or bed) width;
-- plants are the area's plant density grossed up for plant loss, in trays of CountPerTray.
CREATE OR REPLACE PROCEDURE APP_TEMP_SupplierDemandGC(IN UserID INT, IN SupplierID INT, IN DateFrom DATETIME(3),
                                                      IN DateTo DATETIME(3))
BEGIN
  DECLARE vRegionID INT;
  DECLARE vLeadTime INT DEFAULT 0;
  DELETE FROM TEMP_SupplierDemandGC WHERE TEMP_SupplierDemandGC.UserID = UserID;
  SELECT su.RegionID INTO vRegionID FROM PM_Supplier su WHERE su.SupplierID = SupplierID LIMIT 1;
  SELECT IFNULL(MAX(r.HarvestLeadTime), 0) INTO vLeadTime FROM PM_Region r WHERE r.RegionID = vRegionID;

  INSERT INTO TEMP_SupplierDemandGC (UserID, SupplierID, StockCodeID, RegionID, PlantDate, PlantWeek, DrillDate,
                                     DrillWeek, DaysToHarvest, HarvestDate, HarvestWeek, QuantityReq, AreaReq,
                                     MetresReq, PlantsReq, TraysReq)
  SELECT UserID, SupplierID, q.StockCodeID, vRegionID, q.PlantDate, WEEK(q.PlantDate, 3), q.DrillDate,
         WEEK(q.DrillDate, 3), q.CropDuration, q.HarvestDate, WEEK(q.HarvestDate, 3), q.QuantityReq, q.AreaReq,
         IF(q.DrillWidth > 0, q.AreaReq * 10000 / q.DrillWidth, IF(q.BedWidth > 0, q.AreaReq * 10000 / q.BedWidth, 0)),
         q.PlantsReq, IF(q.CountPerTray > 0, q.PlantsReq / q.CountPerTray, 0)
    FROM (SELECT p.*,
                 IF(p.CropDuration > 0, p.HarvestDate - INTERVAL p.CropDuration DAY, NULL) AS DrillDate,
                 IF(p.Transplanted AND p.CropDuration > 0,
                    p.HarvestDate - INTERVAL p.CropDuration DAY + INTERVAL IFNULL(p.PlantDuration, 0) DAY, NULL) AS PlantDate,
                 IF(p.DefaultYield > 0, p.QuantityReq / p.DefaultYield, 0) AS AreaReq,
                 IF(p.Transplanted AND p.DefaultYield > 0,
                    p.QuantityReq / p.DefaultYield * IFNULL(p.PlantDensity, 0) / (1 - LEAST(IFNULL(p.PlantLossPer, 0), 99) / 100), 0) AS PlantsReq
            FROM (SELECT w.StockCodeID, w.HarvestDate, s.Transplanted, ds.CropDuration, ds.PlantDuration, ds.DefaultYield,
                         ds.DrillWidth, ds.BedWidth, ds.PlantDensity, ds.PlantLossPer, ds.CountPerTray,
                         w.Quantity / (1 - LEAST(IFNULL(ds.WastePer, 0), 99) / 100) AS QuantityReq
                    FROM (SELECT f.StockCodeID,
                                 DATE(f.DateRequired) - INTERVAL WEEKDAY(f.DateRequired) DAY - INTERVAL vLeadTime DAY AS HarvestDate,
                                 SUM(f.Quantity) AS Quantity
                            FROM PM_DemandForecast f
                           WHERE f.RecordStatus < 201 AND f.DateRequired BETWEEN DateFrom AND DateTo
                             AND f.StockCodeID IN (SELECT t.SelectedID FROM TEMP_Selected t WHERE t.UserID = UserID)
                           GROUP BY f.StockCodeID, HarvestDate) w
                    JOIN PM_StockCode s ON s.StockCodeID = w.StockCodeID
                    LEFT JOIN PM_DemandSetup ds ON ds.StockCodeID = w.StockCodeID AND ds.RegionID = vRegionID
                                               AND ds.HarvestWeek = WEEK(w.HarvestDate, 3)) p) q;
END //

-- The supplier's drilling programme for the chosen stock codes: per stock code and drill week, the area (and
-- metres) to drill from DateFrom to DateTo.
CREATE OR REPLACE PROCEDURE QRY_SupplierProgram_Drilling(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT t.StockCodeID, IFNULL(s.CWVarietyID, s.StockCodeID) AS VarietyID, s.StockCode, su.SupplierName,
         MIN(t.DrillDate) AS DrillDate, MAX(t.HarvestDate) AS HarvestDate, SUM(t.AreaReq) AS TotalArea,
         SUM(t.MetresReq) AS PlantMetres, SUM(t.MetresReq) AS TotalMetres
    FROM TEMP_SupplierDemandGC t
    JOIN (SELECT DISTINCT x.SelectedID FROM TEMP_Selected x WHERE x.UserID = UserID) sel ON sel.SelectedID = t.StockCodeID
    JOIN PM_StockCode s ON s.StockCodeID = t.StockCodeID
    LEFT JOIN PM_Supplier su ON su.SupplierID = t.SupplierID
   WHERE t.UserID = UserID AND t.QuantityReq > 0 AND t.DrillDate BETWEEN DateFrom AND DateTo
   GROUP BY t.StockCodeID, s.CWVarietyID, s.StockCode, su.SupplierName, YEARWEEK(t.DrillDate, 3)
   ORDER BY s.StockCode, DrillDate;
END //

-- The same for planted crops, per plant week: the plants (and trays) to deliver and plant.
CREATE OR REPLACE PROCEDURE QRY_SupplierProgram_Planting(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT t.StockCodeID, IFNULL(s.CWVarietyID, s.StockCodeID) AS VarietyID, s.StockCode, su.SupplierName,
         MIN(t.DrillDate) AS DeliveryDate, MIN(t.PlantDate) AS PlantDate, MAX(t.HarvestDate) AS HarvestDate,
         SUM(t.AreaReq) AS TotalArea, SUM(t.PlantsReq) AS TotalPlants, SUM(t.TraysReq) AS TotalTrays
    FROM TEMP_SupplierDemandGC t
    JOIN (SELECT DISTINCT x.SelectedID FROM TEMP_Selected x WHERE x.UserID = UserID) sel ON sel.SelectedID = t.StockCodeID
    JOIN PM_StockCode s ON s.StockCodeID = t.StockCodeID
    LEFT JOIN PM_Supplier su ON su.SupplierID = t.SupplierID
   WHERE t.UserID = UserID AND t.QuantityReq > 0 AND t.PlantDate BETWEEN DateFrom AND DateTo
   GROUP BY t.StockCodeID, s.CWVarietyID, s.StockCode, su.SupplierName, YEARWEEK(t.PlantDate, 3)
   ORDER BY s.StockCode, PlantDate;
END //

-- The area already allocated to the supplier's fields for the chosen stock codes, planted (or drilled) from
-- DateFrom to DateTo.
CREATE OR REPLACE PROCEDURE QRY_SupplierFieldAllocation(IN SupplierID INT, IN UserID INT, IN DateFrom DATETIME(3),
                                                        IN DateTo DATETIME(3))
BEGIN
  SELECT a.VarietyID, a.PlantDate, a.TotalArea
    FROM PM_DemandAllocatonField a
    JOIN VW_CW_Field f ON f.PMFieldGUID = a.PMFieldGUID
    JOIN VW_CW_FarmInfo fi ON fi.PMFarmerID = f.PMFarmerID
   WHERE fi.SupplierID = SupplierID AND a.RecordStatus < 201 AND a.PlantDate BETWEEN DateFrom AND DateTo
     AND a.StockCodeID IN (SELECT t.SelectedID FROM TEMP_Selected t WHERE t.UserID = UserID);
END //

-- The supplier's fields with the area cropped (CropWalker croppings and demand already allocated) at some time
-- from DrillDate to HarvestDate, and the area left.
CREATE OR REPLACE PROCEDURE QRY_SupplierFieldCropAreas(IN SupplierID INT, IN DrillDate DATETIME(3), IN HarvestDate DATETIME(3))
BEGIN
  SELECT f.PMFieldID, f.PMFieldGUID, f.FieldName, f.FieldArea,
         IFNULL(cw.Area, 0) + IFNULL(al.Area, 0) AS CropArea,
         GREATEST(IFNULL(f.FieldArea, 0) - IFNULL(cw.Area, 0) - IFNULL(al.Area, 0), 0) AS AvailableArea
    FROM VW_CW_Field f
    JOIN VW_CW_FarmInfo fi ON fi.PMFarmerID = f.PMFarmerID
    LEFT JOIN (SELECT c.PMFieldID, SUM(c.Area) AS Area FROM VW_CW_FieldCroppingDetails c
                WHERE c.DrillDate <= HarvestDate AND IFNULL(c.HarvestDate, c.DrillDate) >= DrillDate
                GROUP BY c.PMFieldID) cw ON cw.PMFieldID = f.PMFieldID
    LEFT JOIN (SELECT a.PMFieldGUID, SUM(a.TotalArea) AS Area FROM PM_DemandAllocatonField a
                WHERE a.RecordStatus < 201 AND IFNULL(a.DrillDate, a.PlantDate) <= HarvestDate
                  AND IFNULL(a.HarvestDate, a.PlantDate) >= DrillDate
                GROUP BY a.PMFieldGUID) al ON al.PMFieldGUID = f.PMFieldGUID
   WHERE fi.SupplierID = SupplierID
   ORDER BY f.FieldName;
END //

-- Demand against allocated crop per stock code and week (frmDemandAllocationStatus): DateRequired is the Monday of
-- the week required; an allocation counts in the week its harvest (plus the region's lead time) serves, for the
-- yield (less waste) of its area by the setup of its supplier's region.
CREATE OR REPLACE PROCEDURE QRY_DemandAllocationStatus(IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  SELECT x.StockCodeID, s.StockCode, x.DateRequired, SUM(x.DemandQuantity) AS DemandQuantity,
         ROUND(SUM(x.AllocationQuantity), 0) AS AllocationQuantity
    FROM (SELECT f.StockCodeID, DATE(f.DateRequired) - INTERVAL WEEKDAY(f.DateRequired) DAY AS DateRequired,
                 f.Quantity AS DemandQuantity, 0 AS AllocationQuantity
            FROM PM_DemandForecast f
           WHERE f.RecordStatus < 201 AND f.DateRequired BETWEEN DateFrom AND DateTo
          UNION ALL
          SELECT a.StockCodeID, DATE(a.HarvestDate + INTERVAL IFNULL(r.HarvestLeadTime, 0) DAY)
                   - INTERVAL WEEKDAY(a.HarvestDate + INTERVAL IFNULL(r.HarvestLeadTime, 0) DAY) DAY,
                 0, a.TotalArea * IFNULL(ds.DefaultYield, 0) * (1 - IFNULL(ds.WastePer, 0) / 100)
            FROM PM_DemandAllocatonField a
            LEFT JOIN VW_CW_Field fl ON fl.PMFieldGUID = a.PMFieldGUID
            LEFT JOIN VW_CW_FarmInfo fi ON fi.PMFarmerID = fl.PMFarmerID
            LEFT JOIN PM_Supplier su ON su.SupplierID = fi.SupplierID
            LEFT JOIN PM_Region r ON r.RegionID = su.RegionID
            LEFT JOIN PM_DemandSetup ds ON ds.StockCodeID = a.StockCodeID AND ds.RegionID = su.RegionID
                                       AND ds.HarvestWeek = WEEK(a.HarvestDate, 3)
           WHERE a.RecordStatus < 201
             AND a.HarvestDate + INTERVAL IFNULL(r.HarvestLeadTime, 0) DAY BETWEEN DateFrom AND DateTo) x
    JOIN PM_StockCode s ON s.StockCodeID = x.StockCodeID
   GROUP BY x.StockCodeID, s.StockCode, x.DateRequired
   ORDER BY s.StockCode, x.DateRequired;
END //

DELIMITER ;
