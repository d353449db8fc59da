-- 022 Supply Forecast: the rows its screens need to start (000_core seeds the menu rows 5101-5105 that open them).

-- The yield units of the supply setup (UnitType 4, as 014 seeds them: frmSupplyConfig picks the drilled default by
-- position 1 and the planted one by position 2) and of the harvest assessment (UnitType 6; the UnitIDs are the ones
-- frmHarvestAssessment converts: 14 per m2, 15 per plant, 16 per ha, 17 per 100 m, 24 per m of row, 26 plants/ha).
INSERT IGNORE INTO APP_Unit (UnitID, UnitName, UnitType) VALUES
  (9, 't/ha', 4), (10, 'kg/m2', 4), (11, 'Plants/m2', 4), (23, 'Ft/Box', 4),
  (14, 'kg/m2', 6), (15, 'kg/plant', 6), (16, 'kg/ha', 6), (17, 'kg/100m', 6), (24, 'kg/m row', 6), (26, 'Plants/ha', 6);
