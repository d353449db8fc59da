-- 017 Procurement: procedures its jobs call. Parameters keep the code's names without @; they are copied into
-- local variables first, and every column is qualified, so a parameter never stands for a column of that name.
DELIMITER //

-- Adds a trace date code (last digit of the year + day of the year, e.g. 6349) for every harvest date of an open
-- allocation that has none yet. 018 calls it with FillProduction for its production dates.
CREATE OR REPLACE PROCEDURE APP_FillTraceDateCodes(IN FillHarvestAllocation INT, IN FillProduction INT)
BEGIN
  IF IFNULL(FillHarvestAllocation, 0) = 1 THEN
    INSERT INTO PM_TraceDateCodes (TraceCode, TraceDate, RecordStatus)
    SELECT CONCAT(RIGHT(YEAR(x.d), 1), LPAD(DAYOFYEAR(x.d), 3, '0')), x.d, 1
      FROM (SELECT DISTINCT CAST(DATE(a.HarvestDate) AS DATETIME) AS d FROM PM_HarvestAllocation a
             WHERE a.RecordStatus < 201 AND a.HarvestDate IS NOT NULL) x
     WHERE NOT EXISTS (SELECT 1 FROM PM_TraceDateCodes t WHERE t.TraceDate = x.d AND t.RecordStatus < 201);
  END IF;
END//

-- Copies an allocation (header and open crop items) to each harvest crew the user ticked in frmHarvestAllocationCopy
-- (TEMP_Selected.SelectedID = UserGroupID). The last statement numbers the new allocations, so the row count the
-- caller reads is the number of allocations made.
CREATE OR REPLACE PROCEDURE APP_CopyHarvestAllocation(IN UserID INT, IN HarvestAllocationID INT)
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  DECLARE vSource INT DEFAULT HarvestAllocationID;
  DECLARE vLine INT;
  SELECT a.ConsignmentItemID INTO vLine FROM PM_HarvestAllocation a WHERE a.HarvestAllocationID = vSource;

  INSERT INTO PM_HarvestAllocation (AllocationNo, ConsignmentItemID, UserGroupID, HarvestDate, Priority, Comments,
                                    UserID, MachineName, RecordStatus, Updated)
  SELECT NULL, a.ConsignmentItemID, t.SelectedID, a.HarvestDate, a.Priority, a.Comments, vUser, a.MachineName, 1, NOW(3)
    FROM PM_HarvestAllocation a INNER JOIN TEMP_Selected t ON t.UserID = vUser
   WHERE a.HarvestAllocationID = vSource AND t.SelectedID <> IFNULL(a.UserGroupID, 0);

  INSERT INTO PM_HarvestAllocationItems (HarvestAllocationID, PMFieldCroppingGUID, Quantity, TotalUnits, TotalPallets,
                                         PalletLabels, HarvestOrder, CutNumber, Comments, UserID, MachineName, RecordStatus, Updated)
  SELECT n.HarvestAllocationID, i.PMFieldCroppingGUID, i.Quantity, i.TotalUnits, i.TotalPallets, i.PalletLabels,
         i.HarvestOrder, i.CutNumber, i.Comments, vUser, i.MachineName, 20, NOW(3)
    FROM PM_HarvestAllocation n INNER JOIN PM_HarvestAllocationItems i ON i.HarvestAllocationID = vSource AND i.RecordStatus < 201
   WHERE n.AllocationNo IS NULL AND n.ConsignmentItemID = vLine;

  SET @lastNo = (SELECT IFNULL(MAX(a.AllocationNo), 0) FROM PM_HarvestAllocation a);
  UPDATE PM_HarvestAllocation SET AllocationNo = (@lastNo := @lastNo + 1)
   WHERE AllocationNo IS NULL AND ConsignmentItemID = vLine ORDER BY HarvestAllocationID;
END//

-- The crop grid of an allocation: the field croppings of the consignment supplier's farm that can be cut for the
-- line's stock code (its crop, or a current assessment allocated to that stock code), not harvested before the
-- harvest date, and every crop already on the allocation (Allocated = 1). ProposedEHD is a column only with
-- IncProposedEHD; ShowAssessedCropsOnly keeps only crops whose current assessment is for the line's stock code.
CREATE OR REPLACE PROCEDURE QRY_FieldCroppingAllocation(IN HarvestAllocationID INT, IN HarvestDate DATETIME(3),
                                                        IN IncProposedEHD BOOLEAN, IN ShowAssessedCropsOnly BOOLEAN)
BEGIN
  DECLARE vID INT DEFAULT IFNULL(HarvestAllocationID, 0);
  DECLARE vDate DATETIME(3) DEFAULT HarvestDate;
  DECLARE vAssessedOnly BOOLEAN DEFAULT IFNULL(ShowAssessedCropsOnly, 0);
  DECLARE vSupplier INT;
  DECLARE vStock INT;
  SELECT c.SupplierID, ci.StockCodeID INTO vSupplier, vStock
    FROM PM_HarvestAllocation a INNER JOIN PM_ConsignmentItems ci ON ci.ConsignmentItemID = a.ConsignmentItemID
         INNER JOIN PM_Consignment c ON c.ConsignmentID = ci.ConsignmentID
   WHERE a.HarvestAllocationID = vID;

  DROP TEMPORARY TABLE IF EXISTS tmp_FieldCroppingAllocation;
  CREATE TEMPORARY TABLE tmp_FieldCroppingAllocation AS
  SELECT i.HarvestAllocationItemID, fc.PMFieldCroppingGUID, fi.FarmerName,
         (i.HarvestAllocationItemID IS NOT NULL) AS Allocated, f.FieldName, fc.Variety, fc.Split, fc.CropBlock,
         fc.DrillDate, fc.EHD, fc.ProposedEHD, ha.QAScore, fc.Unconfirmed, ha.Quantity AS AssessedQuantity,
         i.Quantity AS QuantityAllocated, i.TotalUnits, i.TotalPallets, i.PalletLabels, i.HarvestOrder, i.CutNumber,
         i.Comments
    FROM VW_CW_FieldCropping fc
         INNER JOIN VW_CW_Field f ON f.PMFieldID = fc.PMFieldID
         INNER JOIN CW_Farmer fi ON fi.PMFarmerID = f.PMFarmerID
         LEFT JOIN VW_FieldHarvestAssessment ha ON ha.PMFieldCroppingGUID = fc.PMFieldCroppingGUID
         LEFT JOIN PM_HarvestAllocationItems i ON i.HarvestAllocationID = vID
               AND i.PMFieldCroppingGUID = fc.PMFieldCroppingGUID AND i.RecordStatus < 201
   WHERE i.HarvestAllocationItemID IS NOT NULL
      OR (fi.PMFarmerID IN (SELECT m.PMFarmerID FROM PM_Supplier s INNER JOIN CW_Farm m ON m.PMFarmID = s.PMFarmID
                                WHERE s.SupplierID = vSupplier)
          AND (fc.CropCode IN (SELECT scc.CropCode FROM PM_StockCodeCrops scc WHERE scc.StockCodeID = vStock AND scc.RecordStatus < 201)
               OR ha.StockCodeID = vStock)
          AND (fc.HarvestDate IS NULL OR fc.HarvestDate >= DATE(vDate))
          AND (vAssessedOnly = 0 OR ha.StockCodeID = vStock));

  IF IFNULL(IncProposedEHD, 0) THEN
    SELECT t.HarvestAllocationItemID, t.PMFieldCroppingGUID, t.FarmerName, t.Allocated, t.FieldName, t.Variety, t.Split,
           t.CropBlock, t.DrillDate, t.EHD, t.ProposedEHD, t.QAScore, t.Unconfirmed, t.AssessedQuantity,
           t.QuantityAllocated, t.TotalUnits, t.TotalPallets, t.PalletLabels, t.HarvestOrder, t.CutNumber, t.Comments
      FROM tmp_FieldCroppingAllocation t
     ORDER BY t.FarmerName, t.Allocated DESC, t.HarvestOrder, t.FieldName, t.Variety;
  ELSE
    SELECT t.HarvestAllocationItemID, t.PMFieldCroppingGUID, t.FarmerName, t.Allocated, t.FieldName, t.Variety, t.Split,
           t.CropBlock, t.DrillDate, t.EHD, t.QAScore, t.Unconfirmed, t.AssessedQuantity,
           t.QuantityAllocated, t.TotalUnits, t.TotalPallets, t.PalletLabels, t.HarvestOrder, t.CutNumber, t.Comments
      FROM tmp_FieldCroppingAllocation t
     ORDER BY t.FarmerName, t.Allocated DESC, t.HarvestOrder, t.FieldName, t.Variety;
  END IF;
  DROP TEMPORARY TABLE IF EXISTS tmp_FieldCroppingAllocation;
END//

-- Gives the field croppings the user ticked (TEMP_Selected.SelectedID = PMFieldCroppingID) the stock code: their
-- current harvest assessment takes it, and a cropping without one gets a current assessment for it.
CREATE OR REPLACE PROCEDURE UP_AllocateFieldStockCodes(IN StockCodeID INT, IN UserID INT)
BEGIN
  DECLARE vStock INT DEFAULT StockCodeID;
  DECLARE vUser INT DEFAULT UserID;
  UPDATE PM_FieldHarvestAssessment ha SET ha.StockCodeID = vStock, ha.Updated = NOW(3)
   WHERE ha.IsCurrent = 1 AND ha.RecordStatus < 201
     AND ha.PMFieldCroppingGUID IN (SELECT fc.PMFieldCroppingGUID FROM VW_CW_FieldCropping fc
                                      INNER JOIN TEMP_Selected t ON t.SelectedID = fc.PMFieldCroppingID AND t.UserID = vUser);
  INSERT INTO PM_FieldHarvestAssessment (PMFieldCroppingGUID, StockCodeID, IsCurrent, RecordStatus, AssessmentDate, UserID, Updated)
  SELECT DISTINCT fc.PMFieldCroppingGUID, vStock, 1, 1, NOW(3), vUser, NOW(3)
    FROM VW_CW_FieldCropping fc INNER JOIN TEMP_Selected t ON t.SelectedID = fc.PMFieldCroppingID AND t.UserID = vUser
   WHERE NOT EXISTS (SELECT 1 FROM PM_FieldHarvestAssessment h WHERE h.PMFieldCroppingGUID = fc.PMFieldCroppingGUID
                        AND h.IsCurrent = 1 AND h.RecordStatus < 201);
END//

-- Consignment v intake, per stock code, for consignments ordered in the range. Column 0 is the stock code ID the
-- screen reads back for the detail.
CREATE OR REPLACE PROCEDURE QRY_ConsignmentIntake_Summary(IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  DECLARE vFrom DATETIME(3) DEFAULT DateFrom;
  DECLARE vTo DATETIME(3) DEFAULT DateTo;
  SELECT v.StockCodeID, CONCAT(v.StockCode, ' - ', IFNULL(v.Description, '')) AS StockCode,
         SUM(v.Quantity) AS Quantity, SUM(IFNULL(v.QuantityAccepted, 0)) AS QuantityAccepted,
         SUM(IFNULL(v.TotalAllocated, 0)) AS TotalAllocated, SUM(IFNULL(gi.IntakeQuantity, 0)) AS IntakeQuantity,
         SUM(IFNULL(gi.IntakeQuantity, 0)) - SUM(v.Quantity) AS Variance
    FROM VW_Consignments v
         LEFT JOIN (SELECT g.ConsignmentItemID, SUM(g.ItemCount) AS IntakeQuantity FROM PM_GoodsIntake g
                     WHERE g.RecordStatus < 201 GROUP BY g.ConsignmentItemID) gi ON gi.ConsignmentItemID = v.ConsignmentItemID
   WHERE v.OrderDate BETWEEN vFrom AND vTo
   GROUP BY v.StockCodeID, v.StockCode, v.Description
   ORDER BY v.StockCode;
END//

-- The consignment lines behind one summary row. PickStatus (allocated for harvest) and DispatchStatus (received
-- at intake) are 1 complete, 2 part, 3 none (the screen shows them as QA score styles).
CREATE OR REPLACE PROCEDURE QRY_ConsignmentIntake_Detail(IN StockCodeID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  DECLARE vStock INT DEFAULT StockCodeID;
  DECLARE vFrom DATETIME(3) DEFAULT DateFrom;
  DECLARE vTo DATETIME(3) DEFAULT DateTo;
  SELECT v.ConsignmentNo, v.SupplierName, v.Quantity, IFNULL(v.QuantityAccepted, 0) AS QuantityAccepted,
         IFNULL(v.TotalAllocated, 0) AS TotalAllocated, IFNULL(gi.IntakeQuantity, 0) AS IntakeQuantity,
         IFNULL(gi.IntakeQuantity, 0) - v.Quantity AS Variance,
         CASE WHEN IFNULL(v.TotalAllocated, 0) <= 0 THEN 3 WHEN v.TotalAllocated < v.Quantity THEN 2 ELSE 1 END AS PickStatus,
         CASE WHEN IFNULL(gi.IntakeQuantity, 0) <= 0 THEN 3 WHEN gi.IntakeQuantity < v.Quantity THEN 2 ELSE 1 END AS DispatchStatus
    FROM VW_Consignments v
         LEFT JOIN (SELECT g.ConsignmentItemID, SUM(g.ItemCount) AS IntakeQuantity FROM PM_GoodsIntake g
                     WHERE g.RecordStatus < 201 GROUP BY g.ConsignmentItemID) gi ON gi.ConsignmentItemID = v.ConsignmentItemID
   WHERE v.StockCodeID = vStock AND v.OrderDate BETWEEN vFrom AND vTo
   ORDER BY v.ConsignmentNo;
END//

-- The summary as exported to Excel (six columns, no IDs).
CREATE OR REPLACE PROCEDURE QRY_ConsignmentIntake_SummaryExport(IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  DECLARE vFrom DATETIME(3) DEFAULT DateFrom;
  DECLARE vTo DATETIME(3) DEFAULT DateTo;
  SELECT v.StockCode, v.Description, SUM(v.Quantity) AS Quantity, SUM(IFNULL(v.TotalAllocated, 0)) AS TotalAllocated,
         SUM(IFNULL(gi.IntakeQuantity, 0)) AS IntakeQuantity, SUM(IFNULL(gi.IntakeQuantity, 0)) - SUM(v.Quantity) AS Variance
    FROM VW_Consignments v
         LEFT JOIN (SELECT g.ConsignmentItemID, SUM(g.ItemCount) AS IntakeQuantity FROM PM_GoodsIntake g
                     WHERE g.RecordStatus < 201 GROUP BY g.ConsignmentItemID) gi ON gi.ConsignmentItemID = v.ConsignmentItemID
   WHERE v.OrderDate BETWEEN vFrom AND vTo
   GROUP BY v.StockCode, v.Description
   ORDER BY v.StockCode;
END//

-- Consignment report: the lines of the consignments staged in TEMP_Selected for the user.
CREATE OR REPLACE PROCEDURE RPT_Consignments(IN UserID INT)
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  SELECT v.ConsignmentID, v.ConsignmentNo, v.OrderDate, v.SupplierName, v.DeliveryName, v.DateRequired, v.StockCode,
         v.Description, v.Quantity, v.UnitName, v.UnitQuantity, v.UnitDescription,
         IFNULL(v.TotalAllocated, 0) AS TotalAllocated, v.TotalOutstanding
    FROM VW_Consignments v INNER JOIN TEMP_Selected t ON t.SelectedID = v.ConsignmentID AND t.UserID = vUser
   ORDER BY v.ConsignmentNo, v.ConsignmentItemID;
END//

-- Gives every line of the staged consignments its barcode label (C + line ID) if it has none.
CREATE OR REPLACE PROCEDURE QRY_GenerateConsignmentBarcodes(IN UserID INT)
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  INSERT INTO PM_ConsignmentItemLabels (ConsignmentItemID, Barcode, UserID, Created, RecordStatus)
  SELECT ci.ConsignmentItemID, CONCAT('C', LPAD(ci.ConsignmentItemID, 9, '0')), vUser, NOW(3), 1
    FROM PM_ConsignmentItems ci INNER JOIN TEMP_Selected t ON t.SelectedID = ci.ConsignmentID AND t.UserID = vUser
   WHERE ci.RecordStatus < 201
     AND NOT EXISTS (SELECT 1 FROM PM_ConsignmentItemLabels l WHERE l.ConsignmentItemID = ci.ConsignmentItemID AND l.RecordStatus < 201);
END//

CREATE OR REPLACE PROCEDURE RPT_ConsignmentBarcodes(IN UserID INT)
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  SELECT l.Barcode, v.ConsignmentNo, v.SupplierName, v.DeliveryName, v.StockCode, v.Description, v.Quantity,
         v.UnitName, v.DateRequired
    FROM PM_ConsignmentItemLabels l INNER JOIN VW_Consignments v ON v.ConsignmentItemID = l.ConsignmentItemID
         INNER JOIN TEMP_Selected t ON t.SelectedID = v.ConsignmentID AND t.UserID = vUser
   WHERE l.RecordStatus < 201
   ORDER BY v.ConsignmentNo, l.Barcode;
END//

-- Harvest allocation report: the allocations of the staged crews (TEMP_Selected.SelectedID = UserGroupID) with a
-- harvest date in the range, one row per crop (an allocation with no crop yet gives one row with no crop).
CREATE OR REPLACE PROCEDURE RPT_HarvestAllocation(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  DECLARE vFrom DATETIME(3) DEFAULT DateFrom;
  DECLARE vTo DATETIME(3) DEFAULT DateTo;
  SELECT g.GroupName, a.HarvestDate, a.Priority, a.AllocationNo, a.Comments AS AllocationComments, v.ConsignmentNo,
         v.SupplierName, v.StockCode, v.Description, v.Quantity AS ConsignmentQuantity, v.UnitName, v.DateRequired,
         fr.FarmerName, f.FieldName, fc.Crop, fc.Variety, fc.Split, fc.CropBlock, i.HarvestOrder, i.CutNumber,
         i.Quantity, i.TotalUnits, i.TotalPallets, i.Comments
    FROM PM_HarvestAllocation a
         INNER JOIN TEMP_Selected t ON t.SelectedID = a.UserGroupID AND t.UserID = vUser
         INNER JOIN VW_Consignments v ON v.ConsignmentItemID = a.ConsignmentItemID
         LEFT JOIN PM_UserGroup g ON g.UserGroupID = a.UserGroupID
         LEFT JOIN PM_HarvestAllocationItems i ON i.HarvestAllocationID = a.HarvestAllocationID AND i.RecordStatus < 201
         LEFT JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = i.PMFieldCroppingGUID
         LEFT JOIN VW_CW_Field f ON f.PMFieldID = fc.PMFieldID
         LEFT JOIN CW_Farmer fr ON fr.PMFarmerID = f.PMFarmerID
   WHERE a.RecordStatus < 201 AND a.HarvestDate BETWEEN vFrom AND vTo
   ORDER BY g.GroupName, a.HarvestDate, a.Priority, a.AllocationNo, i.HarvestOrder;
END//

-- Summary: per crew, harvest date and stock code, the totals to cut.
CREATE OR REPLACE PROCEDURE RPT_HarvestAllocationSummary(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  DECLARE vFrom DATETIME(3) DEFAULT DateFrom;
  DECLARE vTo DATETIME(3) DEFAULT DateTo;
  SELECT g.GroupName, CAST(DATE(a.HarvestDate) AS DATETIME) AS HarvestDate, v.StockCode, v.Description,
         COUNT(i.HarvestAllocationItemID) AS Crops, IFNULL(SUM(i.Quantity), 0) AS Quantity,
         IFNULL(SUM(i.TotalUnits), 0) AS TotalUnits, IFNULL(SUM(i.TotalPallets), 0) AS TotalPallets
    FROM PM_HarvestAllocation a
         INNER JOIN TEMP_Selected t ON t.SelectedID = a.UserGroupID AND t.UserID = vUser
         INNER JOIN VW_Consignments v ON v.ConsignmentItemID = a.ConsignmentItemID
         LEFT JOIN PM_UserGroup g ON g.UserGroupID = a.UserGroupID
         LEFT JOIN PM_HarvestAllocationItems i ON i.HarvestAllocationID = a.HarvestAllocationID AND i.RecordStatus < 201
   WHERE a.RecordStatus < 201 AND a.HarvestDate BETWEEN vFrom AND vTo
   GROUP BY g.GroupName, CAST(DATE(a.HarvestDate) AS DATETIME), v.StockCode, v.Description
   ORDER BY g.GroupName, HarvestDate, v.StockCode;
END//

-- Pallet labels for the crops of the staged crews' allocations in the range: each open item gets labels 1..n
-- (n = its pallet labels, else its pallets, at least 1) that it does not have yet. Barcode = H + item ID + label no.
CREATE OR REPLACE PROCEDURE QRY_GenerateHarvestBarcodes(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3))
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  DECLARE vFrom DATETIME(3) DEFAULT DateFrom;
  DECLARE vTo DATETIME(3) DEFAULT DateTo;
  INSERT INTO PM_HarvestAllocationLabels (HarvestAllocationItemID, LabelNo, Barcode, UserID, Created, RecordStatus)
  SELECT i.HarvestAllocationItemID, s.seq, CONCAT('H', LPAD(i.HarvestAllocationItemID, 7, '0'), LPAD(s.seq, 3, '0')), vUser, NOW(3), 1
    FROM PM_HarvestAllocation a
         INNER JOIN TEMP_Selected t ON t.SelectedID = a.UserGroupID AND t.UserID = vUser
         INNER JOIN PM_HarvestAllocationItems i ON i.HarvestAllocationID = a.HarvestAllocationID AND i.RecordStatus < 201
         INNER JOIN seq_1_to_999 s ON s.seq <= GREATEST(IFNULL(i.PalletLabels, 0), IFNULL(i.TotalPallets, 0), 1)
   WHERE a.RecordStatus < 201 AND a.HarvestDate BETWEEN vFrom AND vTo
     AND NOT EXISTS (SELECT 1 FROM PM_HarvestAllocationLabels l WHERE l.HarvestAllocationItemID = i.HarvestAllocationItemID
                        AND l.LabelNo = s.seq AND l.RecordStatus < 201);
END//

-- The labels of those crops, optionally for one consignment (ConsignmentID NULL = all).
CREATE OR REPLACE PROCEDURE RPT_HarvestBarcodes(IN UserID INT, IN DateFrom DATETIME(3), IN DateTo DATETIME(3), IN ConsignmentID INT)
BEGIN
  DECLARE vUser INT DEFAULT UserID;
  DECLARE vFrom DATETIME(3) DEFAULT DateFrom;
  DECLARE vTo DATETIME(3) DEFAULT DateTo;
  DECLARE vConsignment INT DEFAULT ConsignmentID;
  SELECT l.Barcode, l.LabelNo,
         (SELECT COUNT(*) FROM PM_HarvestAllocationLabels c WHERE c.HarvestAllocationItemID = i.HarvestAllocationItemID AND c.RecordStatus < 201) AS LabelCount,
         g.GroupName, a.HarvestDate, v.ConsignmentNo, v.SupplierName, v.StockCode, v.Description, fr.FarmerName,
         f.FieldName, fc.Variety, fc.CropBlock, i.HarvestOrder, i.CutNumber
    FROM PM_HarvestAllocation a
         INNER JOIN TEMP_Selected t ON t.SelectedID = a.UserGroupID AND t.UserID = vUser
         INNER JOIN VW_Consignments v ON v.ConsignmentItemID = a.ConsignmentItemID
         INNER JOIN PM_HarvestAllocationItems i ON i.HarvestAllocationID = a.HarvestAllocationID AND i.RecordStatus < 201
         INNER JOIN PM_HarvestAllocationLabels l ON l.HarvestAllocationItemID = i.HarvestAllocationItemID AND l.RecordStatus < 201
         LEFT JOIN PM_UserGroup g ON g.UserGroupID = a.UserGroupID
         LEFT JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = i.PMFieldCroppingGUID
         LEFT JOIN VW_CW_Field f ON f.PMFieldID = fc.PMFieldID
         LEFT JOIN CW_Farmer fr ON fr.PMFarmerID = f.PMFarmerID
   WHERE a.RecordStatus < 201 AND a.HarvestDate BETWEEN vFrom AND vTo
     AND (vConsignment IS NULL OR v.ConsignmentID = vConsignment)
   ORDER BY g.GroupName, a.HarvestDate, v.ConsignmentNo, i.HarvestOrder, l.LabelNo;
END//

-- Find drilling: the field croppings (drillings) that allocations harvest, newest harvest first. The ID columns
-- are hidden by the screen and handed back to its caller.
CREATE OR REPLACE PROCEDURE QRY_HarvestAllocation_Find()
BEGIN
  SELECT DISTINCT fc.PMFieldCroppingID, f.PMFieldID, v.SupplierID, f.UCN, v.SupplierName, f.FieldName, fc.Crop,
         fc.Variety, fc.Split, fc.CropBlock, fc.DrillDate, a.HarvestDate, v.DateRequired, v.ConsignmentNo
    FROM PM_HarvestAllocationItems i
         INNER JOIN PM_HarvestAllocation a ON a.HarvestAllocationID = i.HarvestAllocationID AND a.RecordStatus < 201
         INNER JOIN VW_Consignments v ON v.ConsignmentItemID = a.ConsignmentItemID
         INNER JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = i.PMFieldCroppingGUID
         INNER JOIN VW_CW_Field f ON f.PMFieldID = fc.PMFieldID
   WHERE i.RecordStatus < 201
   ORDER BY a.HarvestDate DESC, v.SupplierName, f.FieldName;
END//

DELIMITER ;
