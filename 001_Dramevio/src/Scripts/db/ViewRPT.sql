-- Columns of the named view.
SELECT c.name AS Column_Name, t.name AS DataType, c.length AS length, c.xprec AS [Precision],
  c.colid AS Column_Order, CASE c.isnullable WHEN 1 THEN 'Yes' ELSE 'No' END AS Allow_Nulls,
  CASE WHEN t.xusertype > 256 THEN 'Yes' ELSE 'No' END AS IsUDDT
FROM dbo.syscolumns c
JOIN dbo.systypes t ON t.xusertype = c.xusertype
WHERE c.id = OBJECT_ID(N'?')
ORDER BY c.colid
