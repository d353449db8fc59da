-- 017 Procurement: rows its screens need to start: the harvest crews (user groups of type 1) that the allocation,
-- copy and print screens list. (Its menu rows 301-305 are in 000_core.)
INSERT INTO PM_UserGroup (GroupName, GroupTypeID, RecordStatus)
SELECT x.GroupName, 1, 0 FROM (SELECT 'Harvest Crew A' AS GroupName UNION ALL SELECT 'Harvest Crew B') x
 WHERE NOT EXISTS (SELECT 1 FROM PM_UserGroup g WHERE g.GroupName = x.GroupName);
