-- Logical fragmentation of every index of the user tables (SQL Server 2000: DBCC SHOWCONTIG);
-- column 0 (the table id) is hidden by the program.
SET NOCOUNT ON
CREATE TABLE #frag (ObjectName sysname, ObjectId int, IndexName sysname NULL, IndexId int, Lvl int, Pages int,
    Rows bigint, MinimumRecordSize int, MaximumRecordSize int, AverageRecordSize float, ForwardedRecords int,
    Extents int, ExtentSwitches int, AverageFreeBytes float, AveragePageDensity float, ScanDensity float,
    BestCount int, ActualCount int, LogicalFragmentation float, ExtentFragmentation float)
INSERT #frag EXEC ('DBCC SHOWCONTIG WITH TABLERESULTS, ALL_INDEXES, NO_INFOMSGS')
SELECT f.ObjectId AS [Object Id], USER_NAME(o.uid) + '.' + f.ObjectName AS [Table], f.IndexName AS [Index],
    f.Pages AS [Pages], f.Rows AS [Rows], CONVERT(decimal(5, 2), f.ScanDensity) AS [Scan Density %],
    CONVERT(decimal(5, 2), f.LogicalFragmentation) AS [Fragmentation %],
    CASE WHEN f.LogicalFragmentation > 30 THEN 'Yes' ELSE 'No' END AS [Needs Defrag]
FROM #frag f
JOIN dbo.sysobjects o ON o.id = f.ObjectId
WHERE f.IndexId BETWEEN 1 AND 254 AND OBJECTPROPERTY(f.ObjectId, 'IsMSShipped') = 0
ORDER BY f.LogicalFragmentation DESC
DROP TABLE #frag
