-- Biography list: user tables as schema.name (SQL Server 2005 catalog views).
SELECT SCHEMA_NAME(t.schema_id) + '.' + t.name AS [Object]
FROM sys.tables t
WHERE t.is_ms_shipped = 0
ORDER BY t.name
