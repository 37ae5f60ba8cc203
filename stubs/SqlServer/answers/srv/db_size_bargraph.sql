-- db_size_bargraph.sql: each database's share of all databases' file sizes, integer percent.
SELECT db AS "Database:nvarchar",
  CAST(round(100.0 * sum(size_mb) / (SELECT sum(size_mb) FROM database_files)) AS INTEGER) AS "Percent of Total:int"
FROM database_files GROUP BY db ORDER BY 2 DESC, 1;
