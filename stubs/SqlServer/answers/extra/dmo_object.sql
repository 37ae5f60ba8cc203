-- match: SELECT o.id, o.name, USER_NAME(o.uid) AS owner, o.xtype, o.parent_obj FROM dbo.sysobjects o WHERE o.name = @name AND (@owner = N'' OR USER_NAME(o.uid) = @owner) AND o.xtype IN (@type1, @type2, @type3) ORDER BY o.id
-- SQL-DMO replacement (Tables.Item, Views.Item, ...): the object by name, owner (empty: any) and type.
SELECT id AS "id:int", name, schema AS owner, substr(type || '  ', 1, 2) AS xtype, parent_id AS "parent_obj:int"
FROM objects
WHERE db = @db COLLATE NOCASE AND name = @name COLLATE NOCASE AND (@owner = '' OR schema = @owner COLLATE NOCASE)
  AND type IN (@type1, @type2, @type3)
ORDER BY id;
