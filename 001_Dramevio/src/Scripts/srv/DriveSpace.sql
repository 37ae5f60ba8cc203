-- Free space of each fixed drive (xp_fixeddrives): drive, GB free, MB free, and the database files on it.
SET NOCOUNT ON
CREATE TABLE #drives (Drive char(1) PRIMARY KEY, MBFree int)
INSERT INTO #drives EXEC master.dbo.xp_fixeddrives
SELECT d.Drive AS Drive,
    CONVERT(decimal(18, 2), d.MBFree / 1024.0) AS [GB Free],
    d.MBFree AS [MB Free],
    (SELECT COUNT(*) FROM master.dbo.sysaltfiles f WHERE UPPER(LEFT(f.filename, 1)) = d.Drive) AS [Database Files]
FROM #drives d
ORDER BY d.Drive
DROP TABLE #drives
