-- A small sample to try the T&T modules' jobs on (README, "T&T sample data"): the master data the admin screens keep,
-- and the rows no screen of these modules makes (pallets, a confirmed sales order, a consignment and its harvest
-- allocation), all consistent with the CropWalker farms, crops and varieties of 000_core. Dates are relative to the
-- day the database is loaded.

INSERT INTO PM_Location (LocationID, LocationName, LocationLevel, LocationCode, IntakeLocation, StockLocation, ProductionLine) VALUES
  (1, 'Packhouse store', 1, 'PH', 1, 1, 0), (2, 'Cold store', 1, 'CS', 0, 1, 0), (3, 'Packing line 1', 1, 'PL1', 0, 0, 1);
INSERT INTO PM_Region (RegionID, RegionName, RegionLevel, CountryID, HarvestLeadTime) VALUES (1, 'East', 1, 1, 0);
UPDATE CW_Farm SET RegionID = 1 WHERE PMFarmID IN (1, 2, 3);
INSERT INTO PM_Supplier (SupplierID, SupplierCode, SupplierName, SupplierLevel, RegionID, CountryID, SupplierTypeID, CurrencyID, PMFarmID) VALUES
  (1, 'HILL', 'Hill Farms Ltd', 1, 1, 1, 1, 1, 1), (2, 'VALE', 'Vale Growers', 1, 1, 1, 1, 1, 3),
  (3, 'PACK', 'Pack Supplies Ltd', 1, NULL, 1, 3, 1, NULL);
INSERT INTO PM_Customer (CustomerID, CustomerCode, CustomerName, ParentCustomerID, CustomerLevel, CountryID, CurrencyID, TransitDays, DispatchTime) VALUES
  (1, 'FF', 'Fresh Foods plc', NULL, 1, 1, 1, 1, NULL), (2, 'FFN', 'Fresh Foods Depot North', 1, 2, 1, 1, 1, '6');

-- Stock codes: two crops (raw, by kg), a packed product, its box and the pallet, each with its default use-by (hours).
INSERT INTO PM_StockCode (StockCodeID, StockTypeID, StockCode, Description, StockCodeGroup, DefaultUnitID, DefaultUseBy, DefaultWeight, DefaultCount, UnitStockCodeID, QuantityPerUnit, PalletQuantity, QAStatusID) VALUES
  (1, 1, 'LET', 'Iceberg lettuce', 'Lettuce', 1, 72, NULL, NULL, 4, 10, 600, 1),
  (2, 1, 'BRO', 'Broccoli', 'Broccoli', 1, 96, NULL, NULL, 4, 10, 600, 1),
  (3, 3, 'LET10', 'Iceberg lettuce 10 x 1 kg', 'Lettuce', 1, 120, NULL, NULL, 4, 10, 600, 1),
  (4, 10, 'BOX10', 'Lettuce box (10 kg)', NULL, 3, NULL, 0.5, 10, NULL, NULL, NULL, 3),
  (5, 11, 'PAL', 'Wooden pallet', NULL, NULL, NULL, 20, NULL, NULL, NULL, NULL, 3);
INSERT INTO PM_StockCodeCrops (StockCodeID, CropCode, VarietyID, DefaultCrop) VALUES (1, 1, 1, 1), (2, 2, 3, 1);

-- CropWalker fields (each with its UCN) and their current croppings (022's harvest assessment assesses them).
INSERT INTO CW_Field (PMFieldID, PMFieldGUID, PMFarmerID, PMFarmID, FieldName, UCN, FieldArea) VALUES
  (1, '5a3e0000-0000-4000-8000-000000000001', 1, 1, 'Long Acre', 1001, 10),
  (2, '5a3e0000-0000-4000-8000-000000000002', 1, 2, 'Church Field', 1002, 8),
  (3, '5a3e0000-0000-4000-8000-000000000003', 2, 3, 'Vale Bottom', 2001, 12);
INSERT INTO CW_FieldCropping (PMFieldCroppingID, PMFieldCroppingGUID, PMFieldID, CropCode, Variety, Split, CropBlock, DrillDate, HarvestDate, EHD, Unconfirmed, Area) VALUES
  (1, '5a3e0000-0000-4000-8000-000000000101', 1, 1, 'Iceberg', 'A', 'B1', CURDATE() - INTERVAL 60 DAY, CURDATE() + INTERVAL 14 DAY, CURDATE(), 0, 4),
  (2, '5a3e0000-0000-4000-8000-000000000102', 3, 2, 'Parthenon', 'A', 'V1', CURDATE() - INTERVAL 80 DAY, CURDATE() + INTERVAL 7 DAY, CURDATE(), 0, 6);

-- Demand forecasting: the lettuce's setup for region East in every harvest week, and the depot's weekly demand.
INSERT INTO PM_DemandSetup (RegionID, StockCodeID, HarvestWeek, CropDuration, HarvestDuration, HarvestPer, WastePer, UnitID, DefaultYield)
  WITH RECURSIVE w (n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM w WHERE n < 53)
  SELECT 1, 1, n, 70, 7, 100, 10, 9, 20000 FROM w;
INSERT INTO PM_DemandForecast (CustomerID, StockCodeID, Quantity, DateRequired)
  WITH RECURSIVE w (n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM w WHERE n < 12)
  SELECT 2, 1, 2000, CURDATE() - INTERVAL WEEKDAY(CURDATE()) DAY + INTERVAL (7 * n) DAY FROM w;

-- Supply forecasting: the lettuce's and broccoli's setup for region East in every drill week (yield in kg/m2).
INSERT INTO PM_SupplySetup (RegionID, StockCodeID, DrillWeek, CropDuration, HarvestDuration, HarvestPer, WastePer, UnitID, YieldPerUnit, DefaultYield)
  WITH RECURSIVE w (n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM w WHERE n < 53)
  SELECT 1, c.StockCodeID, n, 70, 7, 100, 10, 10, 2, 20000 FROM w, (SELECT 1 AS StockCodeID UNION ALL SELECT 2) c;

-- Procurement: a confirmed consignment of lettuce from Hill Farms, allocated to Harvest Crew A off Long Acre.
INSERT INTO PM_Consignment (ConsignmentID, ConsignmentNo, SupplierID, OrderDate, OrderStatus, DeliveryName, UserID, RecordStatus) VALUES
  (1, 'CN0001', 1, NOW(), 2, 'Packhouse', 1, 1);
INSERT INTO PM_ConsignmentItems (ConsignmentItemID, ConsignmentID, StockCodeID, UnitStockCodeID, Quantity, UnitQuantity, DateRequired, UserID, RecordStatus) VALUES
  (1, 1, 1, 4, 1000, 100, CURDATE() + INTERVAL 1 DAY, 1, 1);
INSERT INTO PM_HarvestAllocation (HarvestAllocationID, AllocationNo, ConsignmentItemID, UserGroupID, HarvestDate, Priority, UserID, RecordStatus)
  SELECT 1, 1, 1, UserGroupID, CURDATE() + INTERVAL 1 DAY, 1, 1, 1 FROM PM_UserGroup WHERE GroupName = 'Harvest Crew A';
INSERT INTO PM_HarvestAllocationItems (HarvestAllocationID, PMFieldCroppingGUID, Quantity, TotalUnits, TotalPallets, HarvestOrder, CutNumber, UserID, RecordStatus) VALUES
  (1, '5a3e0000-0000-4000-8000-000000000101', 600, 60, 1, 1, 1, 1, 1);

-- Sales: the depot's confirmed order (status 2) of 100 kg of LET10 in 10 boxes, required today.
INSERT INTO PM_SalesOrder (SalesOrderID, CustomerID, OrderNo, OrderRef, OrderDate, DateRequired, OrderStatus, UserID) VALUES
  (1, 2, 'SO0001', 'FF-1001', NOW(), CURDATE() + INTERVAL 12 HOUR, 2, 1);
INSERT INTO PM_SalesOrderItems (SalesItemID, SalesOrderID, StockCodeID, Quantity, UnitStockCodeID, UnitQuantity) VALUES (1, 1, 3, 100, 4, 10);

-- Pallets (intake barcodes), each holding its produce with a use-by date, its boxes and the pallet itself: two of
-- LET10 checked by QA (one in each store) and one of raw lettuce still in quarantine.
INSERT INTO PM_StockBatch (StockBatchID, LocationID, Barcode, BatchType, QAStatus, UserID, DateAdded) VALUES
  (1, 1, 'INT000001', 1, 3, 1, NOW() - INTERVAL 1 DAY), (2, 2, 'INT000002', 1, 3, 1, NOW() - INTERVAL 1 DAY),
  (3, 1, 'INT000003', 1, 1, 1, NOW() - INTERVAL 1 DAY);
INSERT INTO PM_StockBatchItems (StockItemID, StockBatchID, StockCodeID, SupplierID, UseByDate) VALUES
  (1, 1, 3, 1, CURDATE() + INTERVAL 5 DAY), (2, 1, 4, NULL, NULL), (3, 1, 5, NULL, NULL),
  (4, 2, 3, 1, CURDATE() + INTERVAL 4 DAY), (5, 2, 4, NULL, NULL), (6, 2, 5, NULL, NULL),
  (7, 3, 1, 1, CURDATE() + INTERVAL 3 DAY), (8, 3, 4, NULL, NULL), (9, 3, 5, NULL, NULL);
INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, NetWeight, MovementDate, UserID) VALUES
  (1, 1, 60, 60, NOW() - INTERVAL 1 DAY, 1), (2, 1, 6, NULL, NOW() - INTERVAL 1 DAY, 1), (3, 1, 1, NULL, NOW() - INTERVAL 1 DAY, 1),
  (4, 1, 40, 40, NOW() - INTERVAL 1 DAY, 1), (5, 1, 4, NULL, NOW() - INTERVAL 1 DAY, 1), (6, 1, 1, NULL, NOW() - INTERVAL 1 DAY, 1),
  (7, 1, 500, 500, NOW() - INTERVAL 1 DAY, 1), (8, 1, 50, NULL, NOW() - INTERVAL 1 DAY, 1), (9, 1, 1, NULL, NOW() - INTERVAL 1 DAY, 1);
-- Their goods intakes (an intake pallet's label is printed from its intake row).
INSERT INTO PM_GoodsIntake (GoodsIntakeID, Barcode, StoreID, LocationID, SupplierID, StockCodeID, NetWeight, DateArrived) VALUES
  (1, 'INT000001', 1, 1, 1, 3, 60, NOW() - INTERVAL 1 DAY), (2, 'INT000002', 2, 2, 1, 3, 40, NOW() - INTERVAL 1 DAY),
  (3, 'INT000003', 1, 1, 1, 1, 500, NOW() - INTERVAL 1 DAY);
