-- DataBaseBusyPercent.sql: each database's share of the sessions' CPU and I/O, integer percent.
SELECT db AS "Database:nvarchar",
  CAST(round(100.0 * sum(cpu + io) / (SELECT max(sum(cpu + io), 1) FROM sessions WHERE db IS NOT NULL)) AS INTEGER) AS "Percent of Total:int"
FROM sessions WHERE db IS NOT NULL
GROUP BY db ORDER BY 2 DESC, 1;
