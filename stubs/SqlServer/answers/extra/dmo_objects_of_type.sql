-- match: SELECT o.id, o.name, USER_NAME(o.uid) AS owner, o.xtype, o.parent_obj FROM dbo.sysobjects o WHERE o.xtype = @xtype AND o.parent_obj = 0 ORDER BY o.name
-- SQL-DMO replacement (Defaults, Rules): the objects of a type that stand on their own.
SELECT id AS "id:int", name, schema AS owner, substr(type || '  ', 1, 2) AS xtype, parent_id AS "parent_obj:int"
FROM objects
WHERE db = @db COLLATE NOCASE AND type = @xtype AND parent_id = 0
ORDER BY name COLLATE NOCASE;
