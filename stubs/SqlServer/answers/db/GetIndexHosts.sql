-- GetIndexHosts.sql: table that holds the index or unique constraint @p1.
SELECT t.name AS Host_Table
FROM indexes i JOIN objects t ON t.id = i.object_id
WHERE i.index_id BETWEEN 1 AND 254 AND t.db = @db COLLATE NOCASE AND i.name = @p1 COLLATE NOCASE;
