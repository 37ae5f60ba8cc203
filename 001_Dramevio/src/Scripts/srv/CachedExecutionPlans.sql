-- Cached execution plans (SQL Server 2000: syscacheobjects), most used first.
SELECT DB_NAME(dbid) AS [Database],
    cacheobjtype AS [Cache Type],
    objtype AS [Object Type],
    usecounts AS [Use Count],
    pagesused * 8 AS [Size KB],
    sql AS [Query Text]
FROM master.dbo.syscacheobjects
WHERE cacheobjtype = 'Compiled Plan'
ORDER BY usecounts DESC
