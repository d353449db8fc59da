-- 022 Supply Forecast: views.

-- The CropWalker views are the core's and 017's. Where one lacks a column these jobs read (the supplier of a farm;
-- a cropping's display text, area, row width and seed rate) it is widened here, keeping the columns it has.
DELIMITER //
BEGIN NOT ATOMIC
  IF NOT EXISTS (SELECT 1 FROM information_schema.columns WHERE table_schema = DATABASE()
                  AND table_name = 'VW_CW_FarmInfo' AND column_name = 'SupplierID') THEN
    EXECUTE IMMEDIATE 'CREATE OR REPLACE VIEW VW_CW_FarmInfo AS
      SELECT f.PMFarmerID, f.FarmerName, f.FarmerCode, m.PMFarmID, m.FarmName, m.RegionID, s.SupplierID, s.SupplierName
        FROM CW_Farmer f JOIN CW_Farm m ON m.PMFarmerID = f.PMFarmerID
        LEFT JOIN PM_Supplier s ON s.PMFarmID = m.PMFarmID AND s.RecordStatus < 201';
  END IF;
  IF (SELECT COUNT(*) FROM information_schema.columns WHERE table_schema = DATABASE() AND table_name = 'VW_CW_FieldCropping'
        AND column_name IN ('CropDisplayText', 'Area', 'RowWidth', 'SeedRate')) < 4 THEN
    EXECUTE IMMEDIATE 'CREATE OR REPLACE VIEW VW_CW_FieldCropping AS
      SELECT fc.PMFieldCroppingID, fc.PMFieldCroppingGUID, fc.PMFieldID, fc.CropCode, c.Crop, fc.Variety, fc.Split,
             fc.CropBlock, fc.DrillDate, fc.HarvestDate, fc.EHD, fc.ProposedEHD, fc.Unconfirmed,
             CONCAT(fld.FieldName, '' '', IFNULL(fc.Variety, ''''), IF(fc.Split IS NULL, '''', CONCAT('' ('', fc.Split, '')''))) AS FieldDisplayText,
             CONCAT(IFNULL(c.Crop, ''''), '' '', IFNULL(fc.Variety, ''''), IF(fc.Split IS NULL, '''', CONCAT('' ('', fc.Split, '')''))) AS CropDisplayText,
             fc.Area, fc.RowWidth, fc.SeedRate
        FROM CW_FieldCropping fc LEFT JOIN CW_Crop c ON c.CropCode = fc.CropCode
             LEFT JOIN CW_Field fld ON fld.PMFieldID = fc.PMFieldID';
  END IF;
END//
DELIMITER ;

-- Live harvest assessments with their cropping, supplier and stock code. TotalAmount is the yield over the whole
-- cropping (YieldAmount x Area); HarvestDate is the cropping's, else the assessment's harvest finish.
CREATE OR REPLACE VIEW VW_FieldHarvestAssessmentDetails AS
  SELECT h.HarvestAssessmentID, h.PMFieldCroppingGUID, fc.PMFieldCroppingID, fc.PMFieldID, fi.SupplierID,
         h.StockCodeID, s.StockCode, h.AssessmentDate, h.EndDate, h.GrowthStage, h.QAScore, h.TargetCut, h.UnitID,
         u.UnitName, h.YieldPerUnit, h.YieldAmount, h.YieldAmount * IFNULL(fc.Area, 0) AS TotalAmount,
         h.AssessmentComments, h.Autoforecast, h.IsCurrent, h.UserID, h.Updated,
         IFNULL(fc.HarvestDate, h.EndDate) AS HarvestDate
    FROM PM_FieldHarvestAssessment h
    LEFT JOIN VW_CW_FieldCropping fc ON fc.PMFieldCroppingGUID = h.PMFieldCroppingGUID
    LEFT JOIN VW_CW_Field fl ON fl.PMFieldID = fc.PMFieldID
    LEFT JOIN (SELECT PMFarmerID, MIN(SupplierID) AS SupplierID FROM VW_CW_FarmInfo GROUP BY PMFarmerID) fi
           ON fi.PMFarmerID = fl.PMFarmerID
    LEFT JOIN PM_StockCode s ON s.StockCodeID = h.StockCodeID
    LEFT JOIN APP_Unit u ON u.UnitID = h.UnitID
   WHERE h.RecordStatus < 201;
