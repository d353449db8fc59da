-- 017 Procurement: views and functions. Views shared with the core or other parts are created only if missing.

-- CropWalker views. VW_CW_FarmInfo is 000_core's view with the supplier each farm is (PM_Supplier.PMFarmID) and
-- the farmer's DMS user added, which the procurement, supply and trace screens join on.
CREATE OR REPLACE VIEW VW_CW_FarmInfo AS
  SELECT f.PMFarmerID, f.FarmerName, f.FarmerCode, m.PMFarmID, m.FarmName, m.RegionID, s.SupplierID, s.SupplierName,
         f.UserID
    FROM CW_Farmer f JOIN CW_Farm m ON m.PMFarmerID = f.PMFarmerID
         LEFT JOIN PM_Supplier s ON s.PMFarmID = m.PMFarmID AND s.RecordStatus < 201;
CREATE VIEW IF NOT EXISTS VW_CW_Field AS
  SELECT PMFieldID, PMFieldGUID, PMFarmerID, PMFarmID, FieldName, UCN FROM CW_Field;
CREATE VIEW IF NOT EXISTS VW_CW_FieldCropping AS
  SELECT fc.PMFieldCroppingID, fc.PMFieldCroppingGUID, fc.PMFieldID, fc.CropCode, c.Crop, fc.Variety, fc.Split,
         fc.CropBlock, fc.DrillDate, fc.HarvestDate, fc.EHD, fc.ProposedEHD, fc.Unconfirmed,
         CONCAT(fld.FieldName, ' ', IFNULL(fc.Variety, ''), IF(fc.Split IS NULL, '', CONCAT(' (', fc.Split, ')'))) AS FieldDisplayText
    FROM CW_FieldCropping fc LEFT JOIN CW_Crop c ON c.CropCode = fc.CropCode
         LEFT JOIN CW_Field fld ON fld.PMFieldID = fc.PMFieldID;

-- Harvest crews and other user groups (000_core owns PM_UserGroup).
CREATE VIEW IF NOT EXISTS VW_UserGroup AS
  SELECT UserGroupID, GroupName, GroupName AS DisplayText, GroupTypeID FROM PM_UserGroup WHERE RecordStatus < 201;
-- Stock codes a CropWalker crop can be sold as.
CREATE VIEW IF NOT EXISTS VW_StockCodeCrops AS
  SELECT scc.StockCodeCropID, scc.StockCodeID, sc.DisplayText, scc.CropCode, c.Crop
    FROM PM_StockCodeCrops scc INNER JOIN VW_StockCode sc ON sc.StockCodeID = scc.StockCodeID
         INNER JOIN VW_CW_Crop c ON c.CropCode = scc.CropCode
   WHERE scc.RecordStatus < 201;
-- The current harvest assessment of each field cropping (Quantity = the yield assessed over the cropping).
CREATE VIEW IF NOT EXISTS VW_FieldHarvestAssessment AS
  SELECT HarvestAssessmentID, PMFieldCroppingGUID, StockCodeID, YieldAmount AS Quantity, QAScore, AssessmentDate
    FROM PM_FieldHarvestAssessment WHERE IsCurrent = 1 AND RecordStatus < 201;

DELIMITER //
-- Quantity allocated to a consignment line: the open items of its open allocations (NULL when none).
CREATE OR REPLACE FUNCTION FNC_ConsignmentItemAllocated(pConsignmentItemID INT) RETURNS DECIMAL(18,2) READS SQL DATA
BEGIN
  RETURN (SELECT SUM(i.Quantity) FROM PM_HarvestAllocationItems i
            INNER JOIN PM_HarvestAllocation a ON a.HarvestAllocationID = i.HarvestAllocationID
           WHERE a.ConsignmentItemID = pConsignmentItemID AND a.RecordStatus < 201 AND i.RecordStatus < 201);
END//
-- Number of open allocations (crews) of a consignment line.
CREATE OR REPLACE FUNCTION FNC_ConsignmentItemAllocations(pConsignmentItemID INT) RETURNS INT READS SQL DATA
BEGIN
  RETURN (SELECT COUNT(*) FROM PM_HarvestAllocation WHERE ConsignmentItemID = pConsignmentItemID AND RecordStatus < 201);
END//
DELIMITER ;

-- One row per open consignment line. QuantityAccepted is updatable through it (frmHarvestAllocation).
CREATE OR REPLACE VIEW VW_Consignments AS
  SELECT c.ConsignmentID, c.ConsignmentNo, ci.ConsignmentItemID, c.SupplierID, s.SupplierName, s.PMFarmID,
         c.OrderDate, c.OrderStatus, c.DeliveryName, ci.StockCodeID, sc.StockCode, sc.Description,
         ci.Quantity, u.UnitName, ci.UnitStockCodeID, ci.UnitQuantity, us.Description AS UnitDescription,
         ci.QuantityAccepted, ci.DateRequired,
         FNC_ConsignmentItemAllocated(ci.ConsignmentItemID) AS TotalAllocated,
         ci.Quantity - IFNULL(FNC_ConsignmentItemAllocated(ci.ConsignmentItemID), 0) AS TotalOutstanding,
         FNC_ConsignmentItemAllocations(ci.ConsignmentItemID) AS AllocationCount
    FROM PM_ConsignmentItems ci
         INNER JOIN PM_Consignment c ON c.ConsignmentID = ci.ConsignmentID
         INNER JOIN PM_Supplier s ON s.SupplierID = c.SupplierID
         INNER JOIN PM_StockCode sc ON sc.StockCodeID = ci.StockCodeID
         LEFT JOIN APP_Unit u ON u.UnitID = sc.DefaultUnitID
         LEFT JOIN PM_StockCode us ON us.StockCodeID = ci.UnitStockCodeID
   WHERE ci.RecordStatus < 201 AND c.RecordStatus < 201;

-- Open allocations with their crew name.
CREATE OR REPLACE VIEW VW_HarvestAllocation AS
  SELECT a.HarvestAllocationID, a.AllocationNo, a.ConsignmentItemID, a.UserGroupID, g.GroupName, a.HarvestDate,
         a.Priority, a.Comments
    FROM PM_HarvestAllocation a LEFT JOIN PM_UserGroup g ON g.UserGroupID = a.UserGroupID
   WHERE a.RecordStatus < 201;

-- Open allocation items with their allocation, consignment and field cropping.
CREATE OR REPLACE VIEW VW_HarvestAllocationDetail AS
  SELECT i.HarvestAllocationItemID, a.HarvestAllocationID, a.AllocationNo, a.ConsignmentItemID, ci.ConsignmentID,
         a.UserGroupID, g.GroupName, a.HarvestDate, a.Priority, fc.PMFieldCroppingID, i.PMFieldCroppingGUID,
         i.Quantity, i.TotalUnits, i.TotalPallets, i.PalletLabels, i.HarvestOrder, i.CutNumber, i.Comments
    FROM PM_HarvestAllocationItems i
         INNER JOIN PM_HarvestAllocation a ON a.HarvestAllocationID = i.HarvestAllocationID
         INNER JOIN PM_ConsignmentItems ci ON ci.ConsignmentItemID = a.ConsignmentItemID
         LEFT JOIN PM_UserGroup g ON g.UserGroupID = a.UserGroupID
         LEFT JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = i.PMFieldCroppingGUID
   WHERE i.RecordStatus < 201 AND a.RecordStatus < 201;

-- Field croppings harvested for each consignment (008 traces a consignment back to its crops).
CREATE OR REPLACE VIEW VW_HarvestAllocationCropping AS
  SELECT DISTINCT ConsignmentID, PMFieldCroppingID FROM VW_HarvestAllocationDetail;
