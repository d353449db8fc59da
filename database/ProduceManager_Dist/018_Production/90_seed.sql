-- 018 Production: rows its screens need to start. (Its menu rows 401-405 are in 000_core; the job select,
-- previous output, return and print output screens open from buttons.)

-- Job line statuses (frmProductionJobs' grid, frmProductionOut's job panel) and the job statuses the planner
-- chooses from, with their caption texts (CaptionType 2, every locale).
INSERT IGNORE INTO APP_ProductionStatus (ProductionStatusID, ResourceID, ListIndex) VALUES
  (1, 'PS_1', 1), (2, 'PS_2', 2), (3, 'PS_3', 3), (4, 'PS_4', 4), (5, 'PS_5', 5);
INSERT IGNORE INTO APP_OrderStatus (OrderStatusID, ResourceID, ListIndex) VALUES
  (1, 'OS_1', 1), (2, 'OS_2', 2), (3, 'OS_3', 3);
INSERT INTO PM_UserCaptions (CaptionType, ResourceID, UserCaption, LCID)
SELECT 2, x.ResourceID, x.UserCaption, NULL
  FROM (SELECT 'PS_1' AS ResourceID, 'Planned' AS UserCaption UNION ALL SELECT 'PS_2', 'Started'
        UNION ALL SELECT 'PS_3', 'Paused' UNION ALL SELECT 'PS_4', 'Stopped' UNION ALL SELECT 'PS_5', 'Closed'
        UNION ALL SELECT 'OS_1', 'Forecast' UNION ALL SELECT 'OS_2', 'Confirmed' UNION ALL SELECT 'OS_3', 'Complete') x
 WHERE NOT EXISTS (SELECT 1 FROM PM_UserCaptions c WHERE c.CaptionType = 2 AND c.ResourceID = x.ResourceID);
