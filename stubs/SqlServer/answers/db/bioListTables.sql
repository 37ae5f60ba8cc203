-- bioListTables.sql and 05-bioListTables.sql: user tables of the current database as "schema.name", ordered by name.
SELECT schema || '.' || name AS "Object" FROM objects
WHERE db = @db COLLATE NOCASE AND type IN ('U')
ORDER BY name COLLATE NOCASE;
