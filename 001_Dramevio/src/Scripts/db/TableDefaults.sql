-- Defaults (constraints and bound defaults) of the columns of the named table.
SELECT d.name AS Default_Name, c.name AS Column_Name, m.text AS Default_Value
FROM dbo.syscolumns c
JOIN dbo.sysobjects d ON d.id = c.cdefault
JOIN dbo.syscomments m ON m.id = d.id AND m.colid = 1
WHERE c.id = OBJECT_ID(N'?')
ORDER BY c.colid
