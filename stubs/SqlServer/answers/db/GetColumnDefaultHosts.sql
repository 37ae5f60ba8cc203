-- GetColumnDefaultHosts.sql: the default @p1; host table and column of a default constraint, or its
-- own name twice for a CREATE DEFAULT default.
SELECT d.name AS Default_Name,
  CASE WHEN d.parent_id = 0 THEN d.name ELSE t.name END AS Host,
  CASE WHEN d.parent_id = 0 THEN d.name ELSE c.name END AS Column_Name
FROM objects d
LEFT JOIN objects t ON t.id = d.parent_id
LEFT JOIN columns c ON c.object_id = d.parent_id AND c.default_id = d.id
WHERE d.type = 'D' AND d.db = @db COLLATE NOCASE AND d.name = @p1 COLLATE NOCASE;
