-- getAllObjects.sql: user objects of the current database as "schema.name" with their type names.
SELECT schema || '.' || name AS "Object",
  CASE type WHEN 'U' THEN 'user table' WHEN 'V' THEN 'view' WHEN 'P' THEN 'Stored Procedure'
    WHEN 'D' THEN 'default' WHEN 'R' THEN 'rule' WHEN 'TR' THEN 'trigger'
    WHEN 'IF' THEN 'Inlined Table-Function' WHEN 'TF' THEN 'Table Function' WHEN 'FN' THEN 'scalar function'
    WHEN 'PK' THEN 'Primary Key' WHEN 'F' THEN 'Foreign Key' WHEN 'UQ' THEN 'Unique Constraint'
    WHEN 'C' THEN 'Check Constraint' END AS "Type"
FROM objects
WHERE db = @db COLLATE NOCASE AND type IN ('U', 'V', 'P', 'D', 'R', 'TR', 'IF', 'TF', 'FN', 'PK', 'F', 'UQ', 'C')
ORDER BY type, 1;
