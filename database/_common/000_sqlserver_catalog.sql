-- SQL Server catalog pieces the suite's inline T-SQL asks about (loaded into every database before its own files).
CREATE OR REPLACE VIEW sysobjects AS
  SELECT CRC32(LOWER(TABLE_NAME)) AS id, TABLE_NAME AS name,
         IF(TABLE_TYPE = 'VIEW', 'V', 'U') AS xtype, IF(TABLE_TYPE = 'VIEW', 'V', 'U') AS type
    FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE()
  UNION ALL
  SELECT CRC32(LOWER(ROUTINE_NAME)), ROUTINE_NAME, IF(ROUTINE_TYPE = 'PROCEDURE', 'P', 'FN'), IF(ROUTINE_TYPE = 'PROCEDURE', 'P', 'FN')
    FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE();

DELIMITER //
-- OBJECT_ID(N'[dbo].[Name]'): the id of a table, view or routine of the current database, else NULL.
CREATE OR REPLACE FUNCTION object_id(obj VARCHAR(400)) RETURNS BIGINT READS SQL DATA
BEGIN
  DECLARE n VARCHAR(400) DEFAULT REPLACE(REPLACE(SUBSTRING_INDEX(obj, '.', -1), '[', ''), ']', '');
  RETURN (SELECT id FROM sysobjects WHERE name = n LIMIT 1);
END//
-- OBJECTPROPERTY(id, N'IsUserTable' | 'IsView' | 'IsProcedure'): 1 or 0, NULL for an unknown id.
CREATE OR REPLACE FUNCTION objectproperty(obj_id BIGINT, prop VARCHAR(100)) RETURNS INT READS SQL DATA
BEGIN
  DECLARE t VARCHAR(2);
  SET t = (SELECT xtype FROM sysobjects WHERE id = obj_id LIMIT 1);
  IF t IS NULL THEN RETURN NULL; END IF;
  RETURN CASE prop WHEN 'IsUserTable' THEN t = 'U' WHEN 'IsTable' THEN t = 'U' WHEN 'IsView' THEN t = 'V'
                   WHEN 'IsProcedure' THEN t = 'P' ELSE 0 END;
END//
DELIMITER ;
