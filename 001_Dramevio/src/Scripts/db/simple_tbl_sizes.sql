-- Table sizes of the current database: each user table's share (integer percent) of the space reserved
-- by all user tables (sysindexes row 0 or 1 of a table holds its whole reservation).
SELECT u.name + '.' + o.name AS [Table],
    CONVERT(int, ROUND(100.0 * i.reserved
        / (SELECT CASE WHEN SUM(CONVERT(float, i2.reserved)) > 0 THEN SUM(CONVERT(float, i2.reserved)) ELSE 1 END
           FROM dbo.sysindexes i2 JOIN dbo.sysobjects o2 ON o2.id = i2.id
           WHERE o2.xtype = 'U' AND i2.indid IN (0, 1)), 0)) AS [Percent]
FROM dbo.sysobjects o
JOIN dbo.sysindexes i ON i.id = o.id AND i.indid IN (0, 1)
JOIN dbo.sysusers u ON u.uid = o.uid
WHERE o.xtype = 'U'
ORDER BY [Percent] DESC, [Table]
