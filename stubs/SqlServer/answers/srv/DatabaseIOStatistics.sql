-- DatabaseIOStatistics.sql: fn_virtualfilestats per file, with its share of all databases' I/O.
SELECT db AS "Database", logical_name AS "File", num_reads AS "Reads:bigint", num_writes AS "Writes:bigint",
  bytes_read AS "Bytes Read:bigint", bytes_written AS "Bytes Written:bigint", io_stall_ms AS "IO Stall (ms):bigint",
  round(100.0 * (bytes_read + bytes_written) / (SELECT sum(bytes_read + bytes_written) FROM database_files), 2) AS "% of Total I/O:decimal(5,2)"
FROM database_files
ORDER BY bytes_read + bytes_written DESC;
