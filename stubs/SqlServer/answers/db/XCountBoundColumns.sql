-- XCountBoundColumns.sql: table columns bound to a CREATE DEFAULT default or to a rule.
SELECT COUNT(*) AS "Bound_Columns:int"
FROM columns c JOIN objects t ON t.id = c.object_id AND t.type = 'U'
LEFT JOIN objects d ON d.id = c.default_id AND d.type = 'D' AND d.parent_id = 0
WHERE t.db = @db COLLATE NOCASE AND (d.id IS NOT NULL OR c.rule_id <> 0);
