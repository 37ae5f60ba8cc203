-- BusyGauge1.sql: CPU %, memory %, I/O % from the seed's performance row.
SELECT cpu_pct AS "CPU:int", memory_pct AS "Memory:int", io_pct AS "IO:int" FROM performance;
