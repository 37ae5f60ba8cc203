-- simple_tbl_sizes.sql: each user table of the current database, its share of the space reserved by all.
SELECT o.schema || '.' || o.name AS "Table:nvarchar",
  CAST(round(100.0 * s.reserved_kb / (SELECT max(sum(s2.reserved_kb), 1) FROM objects o2 JOIN table_space s2 ON s2.object_id = o2.id
     WHERE o2.db = @db AND o2.type = 'U')) AS INTEGER) AS "Percent:int"
FROM objects o JOIN table_space s ON s.object_id = o.id
WHERE o.db = @db AND o.type = 'U'
ORDER BY 2 DESC, 1;
