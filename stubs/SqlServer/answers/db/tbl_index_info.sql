-- tbl_index_info.sql: indexes of table @p1 of the current database.
SELECT o.name AS "Table", i.name AS "Index Name",
  CASE WHEN i.index_id = 1 THEN 'Clustered' ELSE 'Nonclustered' END || CASE WHEN i.is_unique = 1 THEN ', Unique' ELSE '' END AS "Index Type",
  i.rows AS "Indexed Rows:bigint", i.fill_factor AS "Fill Factor:int", i.pages AS "Number of Pages:int"
FROM indexes i JOIN objects o ON o.id = i.object_id
WHERE o.db = @db COLLATE NOCASE AND o.name = @p1 COLLATE NOCASE AND o.type = 'U' AND i.index_id > 0
ORDER BY i.index_id;
