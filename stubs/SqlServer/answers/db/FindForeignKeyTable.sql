-- FindForeignKeyTable.sql: tables whose foreign keys reference the table @p1 (owner.name or name).
SELECT DISTINCT f.schema || '.' || f.name AS "Foreign Key Table"
FROM foreign_key_columns k JOIN objects f ON f.id = k.parent_id JOIN objects r ON r.id = k.referenced_id
WHERE r.db = @db COLLATE NOCASE AND (r.name = @p1 COLLATE NOCASE OR r.schema || '.' || r.name = @p1 COLLATE NOCASE);
