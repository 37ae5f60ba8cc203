-- dbstatus.sql: state and options of every database (DATABASEPROPERTYEX).
SELECT name AS "Database", state AS "Status", recovery_model AS "Recovery Model",
  CASE is_read_only WHEN 1 THEN 'READ_ONLY' ELSE 'READ_WRITE' END AS "Updateability",
  'MULTI_USER' AS "User Access", compatibility_level AS "Compatibility Level:int", owner AS "Owner"
FROM databases
ORDER BY name COLLATE NOCASE;
