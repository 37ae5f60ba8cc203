-- allBioObjects.sql and 05-allBioObjects.sql: tables, views, procedures and functions of the current database as "schema.name", ordered by name.
SELECT schema || '.' || name AS "Object" FROM objects
WHERE db = @db COLLATE NOCASE AND type IN ('U', 'V', 'P', 'FN', 'IF', 'TF')
ORDER BY name COLLATE NOCASE;
