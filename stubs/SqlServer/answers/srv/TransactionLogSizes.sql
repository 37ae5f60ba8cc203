-- TransactionLogSizes.sql: DBCC SQLPERF(LOGSPACE), one row per database.
SELECT d.name AS "Database Name", sum(f.size_mb) AS "Log Size (MB):float",
  100.0 * sum(f.used_mb) / sum(f.size_mb) AS "Log Space Used (%):float", 0 AS "Status:int"
FROM databases d JOIN database_files f ON f.db = d.name AND f.type = 'LOG'
GROUP BY d.dbid, d.name
ORDER BY d.dbid;
