-- Rules bound to the columns of the named table.
SELECT r.name AS [Rule Name], c.name AS [Column Name], m.text
FROM dbo.syscolumns c
JOIN dbo.sysobjects r ON r.id = c.domain AND r.xtype = 'R'
JOIN dbo.syscomments m ON m.id = r.id AND m.colid = 1
WHERE c.id = OBJECT_ID(N'?')
ORDER BY c.colid
