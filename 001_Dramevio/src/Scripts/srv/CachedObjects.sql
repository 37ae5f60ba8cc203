-- Database objects with a plan in the cache (syscacheobjects; its sql column holds the object's name).
SELECT DB_NAME(c.dbid) AS [Database], LEFT(c.sql, 128) AS [Object Name], c.objtype AS [Object Type],
    c.cacheobjtype AS [Cache Type], c.usecounts AS [Use Count], c.pagesused AS [Pages Used]
FROM master.dbo.syscacheobjects c
WHERE c.objtype IN ('Proc', 'Trigger', 'View', 'Check', 'Default', 'Rule')
ORDER BY c.usecounts DESC
