-- Cached execution plans (SQL Server 2005: sys.dm_exec_cached_plans), most used first.
SELECT DB_NAME(t.dbid) AS [Database],
    p.cacheobjtype AS [Cache Type],
    p.objtype AS [Object Type],
    p.usecounts AS [Use Count],
    p.size_in_bytes / 1024 AS [Size KB],
    t.text AS [Query Text]
FROM sys.dm_exec_cached_plans p
CROSS APPLY sys.dm_exec_sql_text(p.plan_handle) t
WHERE p.cacheobjtype = 'Compiled Plan'
ORDER BY p.usecounts DESC
