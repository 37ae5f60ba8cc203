-- Activity by database: each database's share (integer percent) of the CPU and I/O of the sessions
-- connected to it (master.dbo.sysprocesses).
SELECT DB_NAME(p.dbid) AS [Database],
    CONVERT(int, ROUND(100.0 * SUM(CONVERT(float, p.cpu) + p.physical_io)
        / (SELECT CASE WHEN SUM(CONVERT(float, cpu) + physical_io) > 0 THEN SUM(CONVERT(float, cpu) + physical_io) ELSE 1 END
           FROM master.dbo.sysprocesses WHERE dbid > 0), 0)) AS [Percent of Total]
FROM master.dbo.sysprocesses p
WHERE p.dbid > 0
GROUP BY p.dbid
ORDER BY [Percent of Total] DESC, [Database]
