-- The spec view of a check on the device (012 frmAssessment's Specification tab through 011 clsOfflineSpec, in spec
-- storage modes 1 and 2): the offline spec PDF Sync Config keeps in the spec folder, its date against the assessment's
-- last change, and the request for a new one.
-- The device knows an assessment's GUID only from the spec list the sync brings (SYNC_OfflineSpec, keyed by the GUID
-- with the AssessmentID beside it); an assessment without a row there has no offline spec.
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_Assessment_GetGUID(AssessmentID INT)
BEGIN
  SELECT o.AssessmentGUID FROM SYNC_OfflineSpec o WHERE o.AssessmentID = AssessmentID ORDER BY o.Updated DESC LIMIT 1;
END//
-- The PDF on the device and the date of the spec it holds (NULL before its first download).
CREATE OR REPLACE PROCEDURE SYNC_OfflineSpec_GetSpecReportFile(AssessmentGUID CHAR(36))
BEGIN
  SELECT o.SpecReportFile, o.LastUpdate FROM SYNC_OfflineSpec o WHERE o.AssessmentGUID = AssessmentGUID;
END//
-- The assessment's last change as the device knows it: a spec the sync listed as changed on the server (Modified, 20)
-- changed when that sync heard of it; otherwise the spec on the device is the assessment's latest.
CREATE OR REPLACE PROCEDURE QRY_Assessment_GetLastUpdate(AssessmentGUID CHAR(36))
BEGIN
  SELECT CASE WHEN o.Status = 20 THEN o.Updated ELSE o.LastUpdate END FROM SYNC_OfflineSpec o WHERE o.AssessmentGUID = AssessmentGUID;
END//
-- A new spec asked for from the check (mode 1): the next spec download of Sync Config fetches it (Download, 2).
CREATE OR REPLACE PROCEDURE SYNC_OfflineSpec_RequestNewSpec(AssessmentGUID CHAR(36))
BEGIN
  UPDATE SYNC_OfflineSpec o SET o.Status = 2, o.Updated = NOW(3) WHERE o.AssessmentGUID = AssessmentGUID;
END//
DELIMITER ;
