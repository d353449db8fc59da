-- T&T core procedures and functions. SQL Server's table-valued functions (called as "FROM fn(args) alias") are
-- views here under the function's name, read once the SQL stand-in turns "FROM fn(args) alias" into "FROM fn alias".

DELIMITER //

-- 001 frmSearch: the saved searches an administrator can load (all of them).
CREATE OR REPLACE PROCEDURE QRY_SavedSearch()
BEGIN
  SELECT s.SearchID, s.SearchName, src.CaptionName, u.UserName, s.Updated, s.GlobalSearch, s.UserID
    FROM PM_SavedSearch s
    JOIN APP_DictionarySource src ON src.DictionarySourceID = s.DictionarySourceID
    LEFT JOIN PM_User u ON u.UserID = s.UserID
   ORDER BY s.SearchName;
END//

-- 001 frmSearch: the saved searches a user can load: their own and the global ones.
CREATE OR REPLACE PROCEDURE QRY_SavedSearch_User(UserID INT)
BEGIN
  SELECT s.SearchID, s.SearchName, src.CaptionName, u.UserName, s.Updated, s.GlobalSearch, s.UserID
    FROM PM_SavedSearch s
    JOIN APP_DictionarySource src ON src.DictionarySourceID = s.DictionarySourceID
    LEFT JOIN PM_User u ON u.UserID = s.UserID
   WHERE s.UserID = UserID OR s.GlobalSearch = 1
   ORDER BY s.SearchName;
END//

-- 016 frmStockCodeAdmin: every CropWalker variety of a crop linked to a raw-material stock code (PM_StockCodeCrops)
-- becomes a variety stock code (type 4) under it, once.
CREATE OR REPLACE PROCEDURE QRY_SyncCWVarieties()
BEGIN
  INSERT INTO PM_StockCode (StockTypeID, ParentStockCodeID, StockCode, Description, DefaultUnitID, CWVarietyID)
  SELECT DISTINCT 4, sc.StockCodeID, CONCAT('V', v.VarietyID), v.Variety, p.DefaultUnitID, v.VarietyID
    FROM PM_StockCodeCrops sc
    JOIN CW_Variety v ON v.CropCode = sc.CropCode AND v.Hide = 0
    JOIN PM_StockCode p ON p.StockCodeID = sc.StockCodeID AND p.RecordStatus < 201
   WHERE sc.RecordStatus < 201
     AND NOT EXISTS (SELECT 1 FROM PM_StockCode x
                      WHERE x.StockTypeID = 4 AND x.ParentStockCodeID = sc.StockCodeID AND x.CWVarietyID = v.VarietyID);
END//

-- 013 frmUserCaptions: copies the user captions to the CropWalker DMS database. That database is not on this
-- server (no DMS part is installed here), so there is nothing to copy to.
CREATE OR REPLACE PROCEDURE SP_SyncDMSUserCaptions()
BEGIN
  DO 0;
END//

-- Start of the day: FNC_TrimDate(DateRequired) = '20240131'.
CREATE OR REPLACE FUNCTION FNC_TrimDate(d DATETIME(3)) RETURNS DATETIME(3) DETERMINISTIC
BEGIN
  RETURN CAST(DATE(d) AS DATETIME(3));
END//

-- ISO 8601 week number (weeks start on Monday; week 1 holds 4 January), as SystemFunctions.GetWeekNo.
CREATE OR REPLACE FUNCTION FNC_ISOWeek(d DATETIME(3)) RETURNS INT DETERMINISTIC
BEGIN
  RETURN WEEK(d, 3);
END//

-- The e-mail addresses (";"-separated) of the users who get notification type t (PM_UserPermissions type 10).
CREATE OR REPLACE FUNCTION FNC_NotificationUsers(t INT) RETURNS VARCHAR(4000) READS SQL DATA
BEGIN
  RETURN (SELECT GROUP_CONCAT(DISTINCT u.EMail ORDER BY u.EMail SEPARATOR ';')
            FROM PM_UserPermissions p JOIN PM_User u ON u.UserID = p.UserID
           WHERE p.PermissionType = 10 AND p.PermissionTitle = t AND p.PermissionAllow = 1
             AND u.LeftCompany = 0 AND u.EMail IS NOT NULL AND u.EMail <> '');
END//

DELIMITER ;

-- FNC_GetTopLocationID(): each location with the top of its tree.
CREATE OR REPLACE VIEW FNC_GetTopLocationID AS
  WITH RECURSIVE t (LocationID, TopLocationID) AS (
    SELECT LocationID, LocationID FROM PM_Location WHERE ParentLocationID IS NULL
    UNION ALL
    SELECT l.LocationID, t.TopLocationID FROM PM_Location l JOIN t ON l.ParentLocationID = t.LocationID)
  SELECT LocationID, TopLocationID FROM t;

-- FNC_GetTopCustomerID(): each customer (depot) with its head customer.
CREATE OR REPLACE VIEW FNC_GetTopCustomerID AS
  WITH RECURSIVE t (CustomerID, TopCustomerID) AS (
    SELECT CustomerID, CustomerID FROM PM_Customer WHERE ParentCustomerID IS NULL
    UNION ALL
    SELECT c.CustomerID, t.TopCustomerID FROM PM_Customer c JOIN t ON c.ParentCustomerID = t.CustomerID)
  SELECT CustomerID, TopCustomerID FROM t;

-- 001 DataAnalyser sources (APP_DictionarySource.FunctionName), read as "FROM <name>(<UserID>) Search".
CREATE OR REPLACE VIEW FNC_DA_StockCodes AS
  SELECT s.StockCode, s.Description, t.StockType, s.StockCodeGroup, s.StockCodeSubGroup, s.StockCodeArea,
         u.UnitName, s.DefaultWeight, s.PalletQuantity, s.Organic, s.Created
    FROM PM_StockCode s
    LEFT JOIN APP_StockType t ON t.StockTypeID = s.StockTypeID
    LEFT JOIN APP_Unit u ON u.UnitID = s.DefaultUnitID
   WHERE s.RecordStatus < 201;

CREATE OR REPLACE VIEW FNC_DA_Customers AS
  SELECT c.CustomerCode, c.CustomerName, c.CustomerGroup, p.CustomerName AS HeadCustomer, c.Postcode,
         co.Country, cu.CurrencyCode, c.TransitDays, c.Created
    FROM PM_Customer c
    LEFT JOIN PM_Customer p ON p.CustomerID = c.ParentCustomerID
    LEFT JOIN APP_Country co ON co.CountryID = c.CountryID
    LEFT JOIN APP_Currency cu ON cu.CurrencyID = c.CurrencyID
   WHERE c.RecordStatus < 201;

CREATE OR REPLACE VIEW FNC_DA_Suppliers AS
  SELECT s.SupplierCode, s.SupplierName, st.SupplierType, r.RegionName, co.Country, cu.CurrencyCode, s.Created
    FROM PM_Supplier s
    LEFT JOIN APP_SupplierType st ON st.SupplierTypeID = s.SupplierTypeID
    LEFT JOIN PM_Region r ON r.RegionID = s.RegionID
    LEFT JOIN APP_Country co ON co.CountryID = s.CountryID
    LEFT JOIN APP_Currency cu ON cu.CurrencyID = s.CurrencyID
   WHERE s.RecordStatus < 201;
