-- match: SELECT USER_NAME(t.uid) AS owner, t.name AS table_name, c.name AS column_name FROM dbo.syscolumns c JOIN dbo.sysobjects t ON t.id = c.id WHERE t.xtype = 'U' AND (c.cdefault = @id OR c.domain = @id) ORDER BY t.name, c.colid
-- SQL-DMO replacement (ListBoundColumns of a default or rule): table columns bound to it.
SELECT t.schema AS owner, t.name AS table_name, c.name AS column_name
FROM columns c JOIN objects t ON t.id = c.object_id
WHERE t.type = 'U' AND (c.default_id = @id OR c.rule_id = @id)
ORDER BY t.name COLLATE NOCASE, c.column_id;
