-- 019 Quality Control seed rows: the QA actions (APP_QAAction) the stock QA status screen offers (those with a
-- ListIndex), the reject jobs write (4 accept, 5 reject weight change, 7 reject check on a batch) and the supplier
-- rejection report lists, with their caption texts; and a starting defect list for the reject check. The menu rows
-- 601-606 that open the screens are in 000_core.
-- QAStatusID is the APP_QAStatus the action gives the batch; frmStockQAStatus runs status 3 as the fail path
-- (stock moved out as rejects, batch closed).
INSERT IGNORE INTO APP_QAAction (QAActionID, QAAction, ResourceID, QAStatusID, ListIndex, SupplierRejectionReport) VALUES
  (1, 'Release', 'QA_01', 4, 1, 0),
  (2, 'Re-grade', 'QA_02', 2, 3, 0),
  (3, 'Bin', 'QA_03', 3, 4, 1),
  (4, 'Accept', 'QA_04', 3, NULL, 0),
  (5, 'Reject weight change', 'QA_05', 1, NULL, 1),
  (6, 'Return to supplier', 'QA_06', 3, 5, 1),
  (7, 'Reject check', 'QA_07', 1, NULL, 1),
  (8, 'Hold', 'QA_08', 2, 2, 0);

INSERT INTO PM_UserCaptions (CaptionType, ResourceID, UserCaption, LCID)
SELECT 2, x.ResourceID, x.UserCaption, NULL
  FROM (SELECT 'QA_01' AS ResourceID, 'Release' AS UserCaption UNION ALL SELECT 'QA_02', 'Re-grade'
        UNION ALL SELECT 'QA_03', 'Bin' UNION ALL SELECT 'QA_04', 'Accept' UNION ALL SELECT 'QA_05', 'Reject weight change'
        UNION ALL SELECT 'QA_06', 'Return to supplier' UNION ALL SELECT 'QA_07', 'Reject check'
        UNION ALL SELECT 'QA_08', 'Hold') x
 WHERE NOT EXISTS (SELECT 1 FROM PM_UserCaptions c WHERE c.CaptionType = 2 AND c.ResourceID = x.ResourceID);

INSERT INTO PM_ArrivalQADefects (DefectName, DefectLevel, ListIndex)
SELECT x.DefectName, x.DefectLevel, x.ListIndex
  FROM (SELECT 'Rot' AS DefectName, 3 AS DefectLevel, 1 AS ListIndex UNION ALL SELECT 'Bruising', 2, 2
        UNION ALL SELECT 'Pest damage', 2, 3 UNION ALL SELECT 'Undersize', 1, 4) x
 WHERE NOT EXISTS (SELECT 1 FROM PM_ArrivalQADefects d WHERE d.DefectName = x.DefectName);

UPDATE APP_QAStatus SET ListIndex = QAStatusID WHERE ListIndex IS NULL;
