-- 020 Sales Orders seed rows: the customer stock statuses frmCustomerStock lists (its menu rows are in 000_core).
INSERT IGNORE INTO APP_CustomerStockStatus (CustomerStockStatusID, CustomerStockStatus, ListIndex) VALUES
  (1, 'Awaiting returns', 1), (2, 'Returns received', 2), (3, 'Invoiced', 3), (4, 'Queried', 4);
