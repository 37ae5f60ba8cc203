-- match: SELECT o.id, o.name, USER_NAME(o.uid) AS owner, o.xtype, o.parent_obj, m.text FROM dbo.sysobjects o LEFT JOIN dbo.syscomments m ON m.id = o.id AND m.colid = 1 WHERE o.parent_obj = @id AND o.xtype = @xtype ORDER BY o.name
-- SQL-DMO replacement: check constraints or triggers of a table, with their text.
SELECT id AS "id:int", name, schema AS owner, substr(type || '  ', 1, 2) AS xtype, parent_id AS "parent_obj:int", definition AS "text:nvarchar"
FROM objects
WHERE parent_id = @id AND type = @xtype
ORDER BY name COLLATE NOCASE;
