-- Logical fragmentation of every index of the user tables (SQL Server 2005:
-- sys.dm_db_index_physical_stats); column 0 (the table id) is hidden by the program.
SELECT s.object_id AS [Object Id], SCHEMA_NAME(o.schema_id) + '.' + o.name AS [Table], i.name AS [Index],
    s.page_count AS [Pages], p.rows AS [Rows], CONVERT(decimal(5, 2), 100.0 - s.avg_fragmentation_in_percent) AS [Scan Density %],
    CONVERT(decimal(5, 2), s.avg_fragmentation_in_percent) AS [Fragmentation %],
    CASE WHEN s.avg_fragmentation_in_percent > 30 THEN 'Yes' ELSE 'No' END AS [Needs Defrag]
FROM sys.dm_db_index_physical_stats(DB_ID(), NULL, NULL, NULL, 'LIMITED') s
JOIN sys.objects o ON o.object_id = s.object_id
JOIN sys.indexes i ON i.object_id = s.object_id AND i.index_id = s.index_id
JOIN sys.partitions p ON p.object_id = s.object_id AND p.index_id = s.index_id AND p.partition_number = s.partition_number
WHERE s.index_id > 0 AND o.is_ms_shipped = 0
ORDER BY s.avg_fragmentation_in_percent DESC
