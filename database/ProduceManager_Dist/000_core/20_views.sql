-- T&T core views: the live (RecordStatus < 201) rows the screens list, with the display texts their combos show.

-- The menu frmMain builds (ORDER BY MenuIndex); LoadFormPermissions joins APP_Menu itself.
CREATE OR REPLACE VIEW VW_Menu AS
  SELECT MenuID, ParentID, MenuIndex, ModuleName, MenuAction, ResourceID, Description, ImageIndex, SeperatorBefore
    FROM APP_Menu WHERE Hide = 0;

-- Users and user groups (IsUserGroup) that User Admin lists.
CREATE OR REPLACE VIEW VW_User AS
  SELECT UserID, UserName, FullName, WindowsUser, UserLevel, LeftCompany, EMail, Position, PMLocaleID, ParentUserID,
         IsUserGroup
    FROM PM_User WHERE RecordStatus < 201;

CREATE OR REPLACE VIEW VW_StockCode AS
  SELECT s.*, CONCAT(IFNULL(s.StockCode, ''), ' - ', IFNULL(s.Description, '')) AS DisplayText,
         CONCAT(IFNULL(s.StockCode, ''), ' - ', IFNULL(s.Description, ''), ' (', IFNULL(u.UnitName, 'no unit'), ')') AS DisplayTextUnit,
         u.UnitName, t.StockType
    FROM PM_StockCode s
    LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
    LEFT JOIN APP_StockType t ON t.StockTypeID = s.StockTypeID
   WHERE s.RecordStatus < 201 AND s.Hide = 0;

CREATE OR REPLACE VIEW VW_Customer AS
  SELECT c.*, IF(c.CustomerCode IS NULL, c.CustomerName, CONCAT(c.CustomerName, ' (', c.CustomerCode, ')')) AS DisplayText
    FROM PM_Customer c WHERE c.RecordStatus < 201 AND c.Hide = 0;

CREATE OR REPLACE VIEW VW_Supplier AS
  SELECT s.*, IF(s.SupplierCode IS NULL, s.SupplierName, CONCAT(s.SupplierName, ' (', s.SupplierCode, ')')) AS DisplayText
    FROM PM_Supplier s WHERE s.RecordStatus < 201 AND s.Hide = 0;

CREATE OR REPLACE VIEW VW_Location AS
  SELECT * FROM PM_Location WHERE RecordStatus < 201;

CREATE OR REPLACE VIEW VW_CustomerPrice AS
  SELECT p.CustomerPriceID, p.CustomerID, p.StockCodeID, p.DateFrom, p.DateTo, p.UnitCost, p.CurrencyID,
         s.DisplayText, s.StockTypeID, c.CustomerName
    FROM PM_CustomerPrice p
    JOIN VW_StockCode s ON s.StockCodeID = p.StockCodeID
    LEFT JOIN PM_Customer c ON c.CustomerID = p.CustomerID
   WHERE p.RecordStatus < 201;

CREATE OR REPLACE VIEW VW_SupplierPrice AS
  SELECT p.SupplierPriceID, p.SupplierID, p.StockCodeID, p.DateFrom, p.DateTo, p.UnitCost, p.CurrencyID, p.CostFactor,
         p.NumRows, p.SeedsPerM, s.DisplayText, s.StockTypeID, su.SupplierName
    FROM PM_SupplierPrice p
    JOIN VW_StockCode s ON s.StockCodeID = p.StockCodeID
    LEFT JOIN PM_Supplier su ON su.SupplierID = p.SupplierID
   WHERE p.RecordStatus < 201;

-- CropWalker data.
CREATE OR REPLACE VIEW VW_CW_Crop AS
  SELECT CropCode, Crop, Hide FROM CW_Crop;

CREATE OR REPLACE VIEW VW_CW_Variety AS
  SELECT v.VarietyID, v.Variety, v.CropCode, c.Crop, v.Hide
    FROM CW_Variety v JOIN CW_Crop c ON c.CropCode = v.CropCode;

CREATE OR REPLACE VIEW VW_CW_FarmInfo AS
  SELECT f.PMFarmerID, f.FarmerName, f.FarmerCode, m.PMFarmID, m.FarmName, m.RegionID
    FROM CW_Farmer f JOIN CW_Farm m ON m.PMFarmerID = f.PMFarmerID;
