-- Guidance of a check's questions (012 frmAssessment's guidance button through 011 clsResponse.GetAssessmentQuestion_Guidance,
-- shown in 011 frmViewGuidance, or frmViewGuidanceDetail when there are several): a guidance's attachments are
-- tblAttachment rows of source 3 (SystemGlobals.eAttachmentSource.Guidance) on the GuidanceID.
-- QRY_Guidance_List counts them.
DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_Guidance_List(GuidanceSource INT, AssessmentID INT)
BEGIN
  SELECT g.GuidanceID, g.GuidanceDesc, g.GuidanceString, g.GuidanceURL, g.ProcedureURL, g.SpecificationURL,
         (SELECT COUNT(*) FROM tblAttachment a WHERE a.AttachmentSourceID = 3 AND a.SourceObjectID = g.GuidanceID AND a.Deleted = 0) AS NumAttachments,
         0 AS NumLinkedAttachments
    FROM tblGuidance g
   WHERE g.GuidanceSource = GuidanceSource AND (COALESCE(AssessmentID, 0) = 0 OR g.AssessmentID = AssessmentID);
END//
-- The guidance of a question's limits (one card per flag, in flag order), then the question's own; a guidance with
-- attachments gives a row per attachment. Both sets have the same columns (the caller merges them; the detail view
-- shows GuidanceString, AttachmentTitle and the picture it draws into AttachmentImage, titled by Title).
CREATE OR REPLACE PROCEDURE QRY_AssessmentQuestion_GetGuidance(AssessmentQuestionID INT)
BEGIN
  SELECT f.QAFlag AS Title, c.QAFlagID, c.ShortGuidance, g.GuidanceString, g.GuidanceDesc, g.GuidanceURL,
         a.AttachmentTitle, CAST(NULL AS CHAR(1)) AS AttachmentImage, a.AttachmentFileName, a.Attachment
    FROM tblAssessmentQuestionConstraint c
    LEFT JOIN tblQAFlag f ON f.QAFlagID = c.QAFlagID
    LEFT JOIN tblGuidance g ON g.GuidanceID = c.GuidanceID
    LEFT JOIN tblAttachment a ON a.AttachmentSourceID = 3 AND a.SourceObjectID = c.GuidanceID AND a.Deleted = 0
   WHERE c.AssessmentQuestionID = AssessmentQuestionID AND (c.ShortGuidance IS NOT NULL OR c.GuidanceID IS NOT NULL)
   ORDER BY c.QAFlagID, c.ConstraintOrder, a.AttachmentID;
  SELECT COALESCE(g.GuidanceDesc, q.QuestionText) AS Title, CAST(NULL AS INT) AS QAFlagID, q.ShortGuidance, g.GuidanceString,
         g.GuidanceDesc, g.GuidanceURL, a.AttachmentTitle, CAST(NULL AS CHAR(1)) AS AttachmentImage, a.AttachmentFileName, a.Attachment
    FROM tblAssessmentQuestion q
    LEFT JOIN tblGuidance g ON g.GuidanceID = q.GuidanceID
    LEFT JOIN tblAttachment a ON a.AttachmentSourceID = 3 AND a.SourceObjectID = q.GuidanceID AND a.Deleted = 0
   WHERE q.AssessmentQuestionID = AssessmentQuestionID AND (q.ShortGuidance IS NOT NULL OR q.GuidanceID IS NOT NULL)
   ORDER BY a.AttachmentID;
END//
DELIMITER ;

-- The firmness question's guidance, with the probe chart it refers to.
INSERT INTO tblGuidance (GuidanceID, GuidanceSource, AssessmentID, GuidanceDesc, GuidanceString) VALUES
  (1, 1, 1, 'Firmness', 'Press three fruit per box with the 8 mm probe: ripe Hass reads 4 to 9 kgf.');
UPDATE tblAssessmentQuestion SET GuidanceID = 1 WHERE AssessmentQuestionID = 8;
INSERT INTO tblAttachment (AttachmentSourceID, SourceObjectID, AttachmentTitle, AttachmentFileName, Attachment) VALUES
  (3, 1, 'Firmness chart', 'firmness-chart.pdf',
   CONCAT('%PDF-1.4', CHAR(10), '1 0 obj << /Title (Hass firmness chart) >> endobj', CHAR(10), '%%EOF'));
