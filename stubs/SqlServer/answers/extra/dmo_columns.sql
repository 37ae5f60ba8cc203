-- match: SELECT c.colid, c.name, t.name AS type_name, b.name AS base_type, CASE WHEN t.xusertype > 256 THEN 1 ELSE 0 END AS is_user_type, c.length, c.xprec, c.xscale, c.isnullable, COLUMNPROPERTY(c.id, c.name, 'IsIdentity') AS is_identity, ISNULL(d.name, N'') AS default_name, ISNULL(USER_NAME(d.uid), N'') AS default_owner, CASE WHEN d.parent_obj <> 0 THEN 1 ELSE 0 END AS default_is_constraint, ISNULL(m.text, N'') AS default_text, ISNULL(r.name, N'') AS rule_name, ISNULL(USER_NAME(r.uid), N'') AS rule_owner FROM dbo.syscolumns c JOIN dbo.systypes t ON t.xusertype = c.xusertype JOIN dbo.systypes b ON b.xusertype = t.xtype LEFT JOIN dbo.sysobjects d ON d.id = c.cdefault LEFT JOIN dbo.syscomments m ON m.id = c.cdefault AND m.colid = 1 LEFT JOIN dbo.sysobjects r ON r.id = c.domain WHERE c.id = @id AND c.number = 0 ORDER BY c.colid
-- SQL-DMO replacement: columns of a table or view with their type, default (bound or constraint) and rule.
SELECT c.column_id AS "colid:int", c.name, coalesce(c.user_type, c.type_name) AS type_name, c.type_name AS base_type,
  CASE WHEN c.user_type IS NULL THEN 0 ELSE 1 END AS "is_user_type:int", c.max_length AS "length:int",
  c.precision AS "xprec:int", c.scale AS "xscale:int", c.is_nullable AS "isnullable:int", c.is_identity AS "is_identity:int",
  coalesce(d.name, '') AS default_name, coalesce(d.schema, '') AS default_owner,
  CASE WHEN d.parent_id <> 0 THEN 1 ELSE 0 END AS "default_is_constraint:int", coalesce(d.definition, '') AS default_text,
  coalesce(r.name, '') AS rule_name, coalesce(r.schema, '') AS rule_owner
FROM columns c
LEFT JOIN objects d ON d.id = c.default_id AND c.default_id <> 0
LEFT JOIN objects r ON r.id = c.rule_id AND c.rule_id <> 0
WHERE c.object_id = @id AND c.column_id > 0 AND c.name NOT LIKE '@%'
ORDER BY c.column_id;
