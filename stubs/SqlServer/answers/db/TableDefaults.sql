-- TableDefaults.sql: defaults of the columns of the named table, with their text.
SELECT d.name AS Default_Name, c.name AS Column_Name, d.definition AS Default_Value
FROM columns c JOIN objects t ON t.id = c.object_id JOIN objects d ON d.id = c.default_id
WHERE c.default_id <> 0 AND t.db = @db COLLATE NOCASE
  AND (t.name = @p1 COLLATE NOCASE OR t.schema || '.' || t.name = @p1 COLLATE NOCASE)
ORDER BY c.column_id;
