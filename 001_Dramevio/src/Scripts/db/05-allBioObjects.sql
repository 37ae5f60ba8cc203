-- Biography list: tables, views, procedures and functions as schema.name (SQL Server 2005).
SELECT SCHEMA_NAME(o.schema_id) + '.' + o.name AS [Object]
FROM sys.objects o
WHERE o.type IN ('U', 'V', 'P', 'FN', 'IF', 'TF') AND o.is_ms_shipped = 0
ORDER BY o.name
