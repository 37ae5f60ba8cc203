-- The ten cached queries with the most logical reads (SQL Server 2005: sys.dm_exec_query_stats).
SELECT TOP 10 DB_NAME(t.dbid) AS [Database],
    qs.execution_count AS [Executions],
    qs.total_logical_reads AS [Total Reads],
    qs.total_logical_writes AS [Total Writes],
    qs.total_worker_time / 1000 AS [Total CPU (ms)],
    qs.total_elapsed_time / 1000 AS [Total Duration (ms)],
    qs.last_execution_time AS [Last Run],
    SUBSTRING(t.text, qs.statement_start_offset / 2 + 1,
        (CASE qs.statement_end_offset WHEN -1 THEN DATALENGTH(t.text) ELSE qs.statement_end_offset END
         - qs.statement_start_offset) / 2 + 1) AS [Query Text]
FROM sys.dm_exec_query_stats qs
CROSS APPLY sys.dm_exec_sql_text(qs.sql_handle) t
ORDER BY qs.total_logical_reads DESC
