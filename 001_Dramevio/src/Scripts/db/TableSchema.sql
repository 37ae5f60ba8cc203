-- Columns of a table (owner and name given) with their defaults and column extended properties.
SELECT c.name AS Column_Name, t.name AS DataType, c.length AS length, c.xprec AS [Precision],
  c.colid AS Column_Order, CASE c.isnullable WHEN 1 THEN 'Yes' ELSE 'No' END AS Allow_Nulls,
  m.text AS Column_Default, CASE WHEN t.xusertype > 256 THEN 'Yes' ELSE 'No' END AS IsUDDT,
  CAST(p.value AS nvarchar(4000)) AS [Column Level Extended Properties]
FROM dbo.syscolumns c
JOIN dbo.systypes t ON t.xusertype = c.xusertype
LEFT JOIN dbo.syscomments m ON m.id = c.cdefault AND m.colid = 1
LEFT JOIN ::fn_listextendedproperty(N'MS_Description', N'user', N'~', N'table', N'?', N'column', NULL) p
  ON p.objname = c.name COLLATE database_default
WHERE c.id = OBJECT_ID(QUOTENAME(N'~') + N'.' + QUOTENAME(N'?'))
ORDER BY c.colid
