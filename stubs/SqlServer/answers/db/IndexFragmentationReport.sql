-- IndexFragmentationReport.sql (2000: DBCC SHOWCONTIG) and 05-IndexFragmentationReport.sql (2005: dm_db_index_physical_stats): fragmentation of every index of the current
-- database's tables; "Needs Defrag" above 30 %.
SELECT i.object_id AS "Object Id:int", o.schema || '.' || o.name AS "Table", i.name AS "Index",
  i.pages AS "Pages:int", i.rows AS "Rows:bigint", round(100.0 - i.fragmentation_pct, 2) AS "Scan Density %:decimal(5,2)",
  round(i.fragmentation_pct, 2) AS "Fragmentation %:decimal(5,2)",
  CASE WHEN i.fragmentation_pct > 30 THEN 'Yes' ELSE 'No' END AS "Needs Defrag"
FROM indexes i JOIN objects o ON o.id = i.object_id
WHERE o.db = @db COLLATE NOCASE AND o.type = 'U' AND i.index_id > 0
ORDER BY i.fragmentation_pct DESC;
