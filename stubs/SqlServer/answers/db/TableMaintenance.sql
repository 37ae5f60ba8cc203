-- TableMaintenance.sql (2000: sysindexes) and 05-TableMaintenance.sql (2005: dm_db_partition_stats): space used by every user table of the current database, in KB.
SELECT o.schema || '.' || o.name AS "Tables", s.rows AS "Rows:bigint", s.reserved_kb AS "Reserved (KB):bigint",
  s.data_kb AS "Data (KB):bigint", s.index_kb AS "Index (KB):bigint", s.unused_kb AS "Unused (KB):bigint"
FROM objects o JOIN table_space s ON s.object_id = o.id
WHERE o.db = @db COLLATE NOCASE AND o.type = 'U'
ORDER BY 1;
