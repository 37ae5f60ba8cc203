-- GetHostTable.sql: table that holds the key or check constraint @p1.
SELECT t.name AS Host_Table
FROM objects o JOIN objects t ON t.id = o.parent_id
WHERE o.type IN ('PK', 'UQ', 'F', 'C') AND o.db = @db COLLATE NOCASE AND o.name = @p1 COLLATE NOCASE;
