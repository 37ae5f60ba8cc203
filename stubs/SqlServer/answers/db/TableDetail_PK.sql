-- TableDetail_PK.sql: foreign keys of other tables that point at table @p1 of the current database.
SELECT k.referenced_column AS "Primary Key Column", f.name AS "Foreign Key Table", k.parent_column AS "Foreign Key Column"
FROM foreign_key_columns k
JOIN objects t ON t.id = k.referenced_id
JOIN objects f ON f.id = k.parent_id
WHERE t.db = @db COLLATE NOCASE AND t.name = @p1 COLLATE NOCASE
ORDER BY 2, k.column_order;
