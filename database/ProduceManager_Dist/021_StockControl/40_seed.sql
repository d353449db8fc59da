-- 021 Stock Control seed rows: the stock type groups the stock screens filter on, the movement types the movement
-- report lists, and the label size the batch label screens print on. (The Stock menu rows are in 000_core.)

UPDATE APP_StockType t SET t.StockTypeDescription = IFNULL(t.StockTypeDescription, t.StockType),
       t.StockMainGroup = IFNULL(t.StockMainGroup, CASE WHEN t.StockTypeID < 10 THEN 1 WHEN t.StockTypeID < 99 THEN 2 ELSE 3 END);

INSERT IGNORE INTO APP_MovementSources (MovementTypeID, Movement, MovementGroup) VALUES
  (1, 'Goods intake', 'In'), (2, 'To grading', 'Out'), (3, 'From grading', 'In'), (4, 'To production', 'Out'),
  (5, 'From production', 'In'), (6, 'Stock transfer', 'Out'), (7, 'Stock transfer in', 'In'), (8, 'Rejects / QA', 'Out'),
  (9, 'Combined pallet', 'Out'), (10, 'Stock adjustment', 'Adjust'), (11, 'Stock closed', 'Out'), (12, 'Dispatched', 'Out'),
  (14, 'Returned from production', 'In'), (16, 'Customer return', 'In'), (20, 'Opening balance', 'In'),
  (101, 'Supplier consignment', 'In'), (102, 'Customer', 'In'), (103, 'Supplier', 'In'), (104, 'Harvest crew', 'In'),
  (110, 'To harvest crew', 'Out'), (111, 'To production job', 'Out'), (112, 'To supplier', 'Out'), (113, 'To customer', 'Out');

-- A 4 x 6 inch label (twips) for the batch label screens, where no size is set yet.
UPDATE APP_Config c SET c.OptionValue = CASE c.OptionID WHEN 10 THEN '8640' WHEN 11 THEN '5760' ELSE '180' END
 WHERE c.OptionID IN (10, 11, 12, 13, 14, 15) AND c.OptionValue IS NULL;
