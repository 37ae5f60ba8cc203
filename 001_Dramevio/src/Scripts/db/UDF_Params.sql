-- Parameters, return value and result columns of the named user-defined function.
SELECT CASE WHEN c.colid = 0 THEN '(return value)' ELSE c.name END AS Parameter_name,
  CASE WHEN c.colid = 0 THEN 'Return Value' WHEN c.name LIKE '@%' AND c.isoutparam = 1 THEN 'Output'
    WHEN c.name LIKE '@%' THEN 'Input' ELSE 'Result Column' END AS Parameter_Type,
  t.name AS DataType, c.length AS length, c.xprec AS [Precision], c.xscale AS Scale,
  c.colid AS Column_Order, CASE c.isnullable WHEN 1 THEN 'Yes' ELSE 'No' END AS Allow_Nulls
FROM dbo.syscolumns c
JOIN dbo.systypes t ON t.xusertype = c.xusertype
WHERE c.id = OBJECT_ID(N'?')
ORDER BY c.colid
