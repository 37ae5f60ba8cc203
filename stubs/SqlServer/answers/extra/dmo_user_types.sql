-- match: SELECT t.name, USER_NAME(t.uid) AS owner, b.name AS base_type, t.length, t.xprec, t.xscale, t.allownulls, ISNULL(d.name, N'') AS default_name, ISNULL(r.name, N'') AS rule_name FROM dbo.systypes t JOIN dbo.systypes b ON b.xusertype = t.xtype LEFT JOIN dbo.sysobjects d ON d.id = t.tdefault LEFT JOIN dbo.sysobjects r ON r.id = t.domain WHERE t.xusertype > 256 ORDER BY t.name
-- SQL-DMO replacement (UserDefinedDatatypes): the user-defined data types of the database.
SELECT t.name, t.schema AS owner, t.base_type, t.max_length AS "length:int", t.precision AS "xprec:int", t.scale AS "xscale:int",
  t.is_nullable AS "allownulls:int", coalesce(d.name, '') AS default_name, coalesce(r.name, '') AS rule_name
FROM types t
LEFT JOIN objects d ON d.id = t.default_id AND t.default_id <> 0
LEFT JOIN objects r ON r.id = t.rule_id AND t.rule_id <> 0
WHERE t.db = @db COLLATE NOCASE
ORDER BY t.name COLLATE NOCASE;
