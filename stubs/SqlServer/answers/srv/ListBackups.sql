-- ListBackups.sql: backups of the last @p1 days, newest first (msdb backupset + backupmediafamily).
SELECT db AS "Database",
  CASE type WHEN 'D' THEN 'Full' WHEN 'I' THEN 'Differential' WHEN 'L' THEN 'Log' ELSE type END AS "Backup Type",
  backup_start AS "Started:datetime", backup_finish AS "Finished:datetime",
  round(size_bytes / 1048576.0, 2) AS "Size (MB):decimal(12,2)", device_name AS "Device", user_name AS "User"
FROM backups
WHERE backup_start >= datetime('now', 'localtime', '-' || @p1 || ' days')
ORDER BY backup_start DESC;
