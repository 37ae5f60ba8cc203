-- Biography list: stored procedures as schema.name (SQL Server 2005 catalog views).
SELECT SCHEMA_NAME(p.schema_id) + '.' + p.name AS [Object]
FROM sys.procedures p
WHERE p.is_ms_shipped = 0 AND p.type = 'P'
ORDER BY p.name
