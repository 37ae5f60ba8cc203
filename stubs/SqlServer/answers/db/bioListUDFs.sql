-- bioListUDFs.sql: user-defined functions of the current database as "schema.name", ordered by name.
SELECT schema || '.' || name AS "Object" FROM objects
WHERE db = @db COLLATE NOCASE AND type IN ('FN', 'IF', 'TF')
ORDER BY name COLLATE NOCASE;
