-- Backups taken in the last days (the caller puts the number of days in), newest first.
SELECT b.database_name AS [Database],
    CASE b.type WHEN 'D' THEN 'Full' WHEN 'I' THEN 'Differential' WHEN 'L' THEN 'Log' ELSE b.type END AS [Backup Type],
    b.backup_start_date AS [Started],
    b.backup_finish_date AS [Finished],
    CONVERT(decimal(12, 2), b.backup_size / 1048576.0) AS [Size (MB)],
    m.physical_device_name AS [Device],
    b.user_name AS [User]
FROM msdb.dbo.backupset b
JOIN msdb.dbo.backupmediafamily m ON m.media_set_id = b.media_set_id
WHERE b.backup_start_date >= DATEADD(dd, -?, GETDATE())
ORDER BY b.backup_start_date DESC
