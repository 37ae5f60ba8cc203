-- tbl_size_percent.sql: size of every user table of the current database in MB and its share of all of them.
SELECT o.name AS "Table", s.rows AS "Rows:bigint",
  round(s.data_kb / 1024.0, 2) AS "Data Space Used:decimal(12,2)",
  round(s.index_kb / 1024.0, 2) AS "Index Space Used:decimal(12,2)",
  round((s.data_kb + s.index_kb) / 1024.0, 2) AS "Total Size:decimal(12,2)",
  round(100.0 * (s.data_kb + s.index_kb) / (SELECT sum(t.data_kb + t.index_kb) FROM table_space t
    JOIN objects x ON x.id = t.object_id WHERE x.db = @db COLLATE NOCASE AND x.type = 'U'), 2) AS "Percent of Database:decimal(5,2)"
FROM objects o JOIN table_space s ON s.object_id = o.id
WHERE o.db = @db COLLATE NOCASE AND o.type = 'U'
ORDER BY s.data_kb + s.index_kb DESC;
