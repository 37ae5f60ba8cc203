-- TableSize.sql: sp_spaceused figures of the named table, in MB with two decimals.
SELECT s.rows AS "Number_of_Rows:bigint",
  round(s.reserved_kb / 1024.0, 2) AS "Reserved_MB:decimal", round(s.data_kb / 1024.0, 2) AS "Data_MB:decimal",
  round(s.index_kb / 1024.0, 2) AS "Index_Size_MB:decimal", round(s.unused_kb / 1024.0, 2) AS "Unused_MB:decimal"
FROM table_space s JOIN objects o ON o.id = s.object_id
WHERE o.db = @db COLLATE NOCASE AND (o.name = @p1 COLLATE NOCASE OR o.schema || '.' || o.name = @p1 COLLATE NOCASE);
