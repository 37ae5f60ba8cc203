-- Space used by every user table (SQL Server 2005: sys.dm_db_partition_stats), in KB.
SELECT SCHEMA_NAME(o.schema_id) + '.' + o.name AS [Tables],
    SUM(CASE WHEN p.index_id < 2 THEN p.row_count ELSE 0 END) AS [Rows],
    SUM(p.reserved_page_count) * 8 AS [Reserved (KB)],
    SUM(CASE WHEN p.index_id < 2 THEN p.in_row_data_page_count + p.lob_used_page_count + p.row_overflow_used_page_count
        ELSE p.lob_used_page_count + p.row_overflow_used_page_count END) * 8 AS [Data (KB)],
    (SUM(p.used_page_count) - SUM(CASE WHEN p.index_id < 2 THEN p.in_row_data_page_count + p.lob_used_page_count
        + p.row_overflow_used_page_count ELSE p.lob_used_page_count + p.row_overflow_used_page_count END)) * 8 AS [Index (KB)],
    (SUM(p.reserved_page_count) - SUM(p.used_page_count)) * 8 AS [Unused (KB)]
FROM sys.objects o
JOIN sys.dm_db_partition_stats p ON p.object_id = o.object_id
WHERE o.type = 'U' AND o.is_ms_shipped = 0
GROUP BY o.schema_id, o.name
ORDER BY 1
