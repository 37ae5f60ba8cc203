-- Size of every user table in MB and its share of the database's data and index space.
SET NOCOUNT ON
CREATE TABLE #t ([Table] sysname, [Rows] bigint, DataKB bigint, IndexKB bigint)
INSERT #t
SELECT o.name,
    MAX(CASE WHEN i.indid < 2 THEN i.rows END),
    SUM(CASE WHEN i.indid < 2 THEN i.dpages WHEN i.indid = 255 THEN i.used ELSE 0 END) * 8,
    (SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.used ELSE 0 END)
        - SUM(CASE WHEN i.indid < 2 THEN i.dpages WHEN i.indid = 255 THEN i.used ELSE 0 END)) * 8
FROM dbo.sysobjects o
JOIN dbo.sysindexes i ON i.id = o.id
WHERE o.xtype = 'U' AND OBJECTPROPERTY(o.id, 'IsMSShipped') = 0
GROUP BY o.id, o.name
DECLARE @total float
SELECT @total = SUM(DataKB + IndexKB) FROM #t
SELECT [Table], [Rows],
    CONVERT(decimal(12, 2), DataKB / 1024.0) AS [Data Space Used],
    CONVERT(decimal(12, 2), IndexKB / 1024.0) AS [Index Space Used],
    CONVERT(decimal(12, 2), (DataKB + IndexKB) / 1024.0) AS [Total Size],
    CONVERT(decimal(5, 2), 100.0 * (DataKB + IndexKB) / NULLIF(@total, 0)) AS [Percent of Database]
FROM #t
ORDER BY DataKB + IndexKB DESC
DROP TABLE #t
