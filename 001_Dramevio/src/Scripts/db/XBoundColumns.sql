-- Table columns bound to a default (sp_bindefault) or a rule (sp_bindrule) (SQL Server 2005).
SELECT SCHEMA_NAME(t.schema_id) + '.' + t.name AS Table_Name, c.name AS [Bound To Column],
  d.name AS [Bound Default], r.name AS [Bound Rule]
FROM sys.columns c
JOIN sys.tables t ON t.object_id = c.object_id
LEFT JOIN sys.objects d ON d.object_id = c.default_object_id AND d.type = 'D' AND d.parent_object_id = 0
LEFT JOIN sys.objects r ON r.object_id = c.rule_object_id
WHERE d.object_id IS NOT NULL OR r.object_id IS NOT NULL
ORDER BY t.name, c.column_id
