-- bioListProcs.sql and 05-bioListProcs.sql: stored procedures of the current database as "schema.name", ordered by name.
SELECT schema || '.' || name AS "Object" FROM objects
WHERE db = @db COLLATE NOCASE AND type IN ('P')
ORDER BY name COLLATE NOCASE;
