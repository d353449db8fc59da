-- 015 Dispatch: rows its screens need. Menu rows 801-803 (dispatch, view dispatches, customer returns) are in
-- 000_core; the print dispatch screen of this part gets its row here, under the Dispatch menu (licensed as 801).
INSERT INTO APP_Menu (MenuID, ParentID, MenuIndex, ModuleName, MenuAction, ResourceID, Description, ImageIndex, SeperatorBefore)
SELECT 804, 8, 535, m.ModuleName, 'Lanvalor.TT.Dispatch;frmPrintDispatch;True', 'M_804', 'Print dispatch', 0, 0
  FROM APP_Menu m WHERE m.MenuID = 801 AND NOT EXISTS (SELECT 1 FROM APP_Menu x WHERE x.MenuID = 804);
INSERT INTO PM_UserCaptions (CaptionType, ResourceID, UserCaption, LCID)
SELECT 2, 'M_804', 'Print dispatch', NULL FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM PM_UserCaptions c WHERE c.ResourceID = 'M_804');

-- How the seeded units count (frmDispatch and frmCustomerReturns): weights by weight, the rest by count.
UPDATE APP_Unit SET QuantityType = IF(UnitName IN ('kg', 'tonne'), 1, 2) WHERE QuantityType IS NULL;

-- The first pallet type entry of frmDispatch (ReadCaption(23), "no pallet type"): 013's Captions.resx holds it empty,
-- which clsCaptions logs as not found.
INSERT INTO PM_UserCaptions (CaptionType, ResourceID, UserCaption, LCID)
SELECT 2, 'C_0023', '(none)', NULL FROM DUAL
 WHERE NOT EXISTS (SELECT 1 FROM PM_UserCaptions c WHERE c.ResourceID = 'C_0023');
