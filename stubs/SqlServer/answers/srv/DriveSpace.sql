-- DriveSpace.sql: xp_fixeddrives with GB free and the count of database files on each drive.
SELECT d.drive AS "Drive:nvarchar", d.free_mb / 1024.0 AS "GB Free:decimal", d.free_mb AS "MB Free:int",
  (SELECT count(*) FROM database_files f WHERE upper(substr(f.physical_name, 1, 1)) = d.drive) AS "Database Files:int"
FROM drives d ORDER BY d.drive;
