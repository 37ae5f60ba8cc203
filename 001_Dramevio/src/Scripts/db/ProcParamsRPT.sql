-- Parameters of the named stored procedure.
SELECT c.name AS Column_Name, t.name AS DataType, c.length AS length, c.xprec AS [Precision],
  c.colid AS Column_Order, CASE c.isnullable WHEN 1 THEN 'Yes' ELSE 'No' END AS Allow_Nulls
FROM dbo.syscolumns c
JOIN dbo.systypes t ON t.xusertype = c.xusertype
WHERE c.id = OBJECT_ID(N'?') AND c.number = 1
ORDER BY c.colid
