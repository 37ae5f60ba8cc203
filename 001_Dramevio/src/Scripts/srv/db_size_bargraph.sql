-- Database sizes: each database's share (integer percent) of the size of all databases' files
-- (master.dbo.sysaltfiles, sizes in 8 KB pages).
SELECT DB_NAME(f.dbid) AS [Database],
    CONVERT(int, ROUND(100.0 * SUM(CONVERT(float, f.size))
        / (SELECT SUM(CONVERT(float, a.size)) FROM master.dbo.sysaltfiles a WHERE DB_NAME(a.dbid) IS NOT NULL), 0)) AS [Percent of Total]
FROM master.dbo.sysaltfiles f
WHERE DB_NAME(f.dbid) IS NOT NULL
GROUP BY f.dbid
ORDER BY [Percent of Total] DESC, [Database]
