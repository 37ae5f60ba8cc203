-- TableIndexes.sql: sp_helpindex of the object @p1 (owner.name or name); no rows for a heap or a view.
SELECT i.name AS index_name,
  lower(i.type) || CASE WHEN i.is_unique = 1 THEN ', unique' ELSE '' END
    || CASE WHEN i.is_primary_key = 1 THEN ', primary key' WHEN i.is_unique_constraint = 1 THEN ', unique key' ELSE '' END
    || ' located on PRIMARY' AS index_description,
  i.key_columns AS index_keys
FROM indexes i JOIN objects o ON o.id = i.object_id
WHERE i.index_id BETWEEN 1 AND 254 AND o.db = @db COLLATE NOCASE
  AND (o.name = @p1 COLLATE NOCASE OR o.schema || '.' || o.name = @p1 COLLATE NOCASE)
ORDER BY i.name COLLATE NOCASE;
