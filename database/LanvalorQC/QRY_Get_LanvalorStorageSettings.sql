-- Lanvalor Storage API settings that 011 (QCReport, clsResponse, clsGenericPOSummaryReport) reads from the first row
-- of QRY_Get_LanvalorStorageSettings. The seed row points at the storage stand-in as the README starts it:
--   mono bin/StorageApi.exe --port 5080 --key lanvalor-qc-key --secret lanvalor-qc-secret --folder /tmp/lanvalor-storage
CREATE TABLE LanvalorStorageSettings (
  StorageApiUrl VARCHAR(500) NOT NULL,
  ApiKey VARCHAR(200) NOT NULL,
  GLSSecret VARCHAR(200) NOT NULL
);
INSERT INTO LanvalorStorageSettings (StorageApiUrl, ApiKey, GLSSecret)
  VALUES ('http://127.0.0.1:5080', 'lanvalor-qc-key', 'lanvalor-qc-secret');

DELIMITER //
CREATE OR REPLACE PROCEDURE QRY_Get_LanvalorStorageSettings()
BEGIN
  SELECT StorageApiUrl, ApiKey, GLSSecret FROM LanvalorStorageSettings;
END//
DELIMITER ;
