-- Number of table columns bound to a default (sp_bindefault) or a rule (sp_bindrule) (SQL Server 2005).
SELECT COUNT(*) AS Bound_Columns
FROM sys.columns c
JOIN sys.tables t ON t.object_id = c.object_id
LEFT JOIN sys.objects d ON d.object_id = c.default_object_id AND d.type = 'D' AND d.parent_object_id = 0
WHERE d.object_id IS NOT NULL OR c.rule_object_id <> 0
