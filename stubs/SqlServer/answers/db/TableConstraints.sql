-- TableConstraints.sql: keys, unique, check and default constraints of the current database's tables.
SELECT t.name AS "Table", c.name AS "Constraint",
  CASE c.type WHEN 'PK' THEN 'Primary Key' WHEN 'F' THEN 'Foreign Key' WHEN 'UQ' THEN 'Unique Constraint'
    WHEN 'C' THEN 'Check Constraint' WHEN 'D' THEN 'Default' END AS "Constraint Type",
  (SELECT r.name FROM foreign_key_columns k JOIN objects r ON r.id = k.referenced_id
    WHERE k.constraint_id = c.id ORDER BY k.column_order LIMIT 1) AS "References:nvarchar",
  c.definition AS "Definition:nvarchar"
FROM objects c JOIN objects t ON t.id = c.parent_id
WHERE c.db = @db COLLATE NOCASE AND c.type IN ('PK', 'F', 'UQ', 'C', 'D') AND t.type = 'U'
ORDER BY 1, 3, 2;
