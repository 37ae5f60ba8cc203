-- match: SELECT USER_NAME(t.uid) AS owner, t.name AS table_name, c.name AS column_name FROM dbo.syscolumns c JOIN dbo.sysobjects t ON t.id = c.id JOIN dbo.systypes ty ON ty.xusertype = c.xusertype WHERE t.xtype = 'U' AND ty.name = @typename ORDER BY t.name, c.colid
-- SQL-DMO replacement (ListBoundColumns of a user-defined data type): table columns declared with it.
SELECT t.schema AS owner, t.name AS table_name, c.name AS column_name
FROM columns c JOIN objects t ON t.id = c.object_id
WHERE t.type = 'U' AND t.db = @db COLLATE NOCASE AND c.user_type = @typename COLLATE NOCASE
ORDER BY t.name COLLATE NOCASE, c.column_id;
