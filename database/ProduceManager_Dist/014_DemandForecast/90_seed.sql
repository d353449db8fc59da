-- 014 Demand Forecast: the rows its screens need to start (000_core seeds the menu rows 5001-5007 that open them).

-- The yield units of the demand setup (UnitType 4; the UnitIDs are the ones eFieldUnit and 022 frmSupplyConfig
-- test). frmDemandConfig picks the drilled default by position 1 and the planted one by position 2.
INSERT IGNORE INTO APP_Unit (UnitID, UnitName, UnitType) VALUES
  (9, 't/ha', 4), (10, 'kg/m2', 4), (11, 'Plants/m2', 4), (23, 'Ft/Box', 4);
