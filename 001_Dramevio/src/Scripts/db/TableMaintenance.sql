-- Space used by every user table (SQL Server 2000: sysindexes, as sp_spaceused counts it), in KB.
SELECT USER_NAME(o.uid) + '.' + o.name AS [Tables],
    MAX(CASE WHEN i.indid < 2 THEN i.rows END) AS [Rows],
    SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.reserved ELSE 0 END) * 8 AS [Reserved (KB)],
    SUM(CASE WHEN i.indid < 2 THEN i.dpages WHEN i.indid = 255 THEN i.used ELSE 0 END) * 8 AS [Data (KB)],
    (SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.used ELSE 0 END)
        - SUM(CASE WHEN i.indid < 2 THEN i.dpages WHEN i.indid = 255 THEN i.used ELSE 0 END)) * 8 AS [Index (KB)],
    (SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.reserved ELSE 0 END)
        - SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.used ELSE 0 END)) * 8 AS [Unused (KB)]
FROM dbo.sysobjects o
JOIN dbo.sysindexes i ON i.id = o.id
WHERE o.xtype = 'U' AND OBJECTPROPERTY(o.id, 'IsMSShipped') = 0
GROUP BY o.uid, o.name
ORDER BY 1
