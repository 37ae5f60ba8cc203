-- XBoundColumns.sql: table columns bound to a CREATE DEFAULT default or to a rule.
SELECT t.schema || '.' || t.name AS Table_Name, c.name AS "Bound To Column",
  d.name AS "Bound Default:nvarchar", r.name AS "Bound Rule:nvarchar"
FROM columns c JOIN objects t ON t.id = c.object_id AND t.type = 'U'
LEFT JOIN objects d ON d.id = c.default_id AND d.type = 'D' AND d.parent_id = 0
LEFT JOIN objects r ON r.id = c.rule_id AND c.rule_id <> 0
WHERE t.db = @db COLLATE NOCASE AND (d.id IS NOT NULL OR r.id IS NOT NULL)
ORDER BY t.name COLLATE NOCASE, c.column_id;
