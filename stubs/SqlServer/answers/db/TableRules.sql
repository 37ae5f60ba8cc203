-- TableRules.sql: rules bound to the columns of the named table, with their text.
SELECT r.name AS "Rule Name", c.name AS "Column Name", r.definition AS text
FROM columns c JOIN objects t ON t.id = c.object_id JOIN objects r ON r.id = c.rule_id AND r.type = 'R'
WHERE c.rule_id <> 0 AND t.db = @db COLLATE NOCASE
  AND (t.name = @p1 COLLATE NOCASE OR t.schema || '.' || t.name = @p1 COLLATE NOCASE)
ORDER BY c.column_id;
