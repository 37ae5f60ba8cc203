-- 05-Top10CPUTime.sql (2005: dm_exec_query_stats): the ten cached queries with the highest total_cpu_ms.
SELECT db AS "Database", execution_count AS "Executions:bigint", total_reads AS "Total Reads:bigint",
  total_writes AS "Total Writes:bigint", total_cpu_ms AS "Total CPU (ms):bigint",
  total_elapsed_ms AS "Total Duration (ms):bigint", last_execution_time AS "Last Run:datetime", sql_text AS "Query Text"
FROM query_stats
ORDER BY total_cpu_ms DESC
LIMIT 10;
