-- UDF_Params.sql: return value, parameters and result columns of the named function.
SELECT CASE WHEN c.column_id = 0 THEN '(return value)' ELSE c.name END AS Parameter_name,
  CASE WHEN c.column_id = 0 THEN 'Return Value' WHEN c.name LIKE '@%' AND c.is_output = 1 THEN 'Output'
    WHEN c.name LIKE '@%' THEN 'Input' ELSE 'Result Column' END AS Parameter_Type,
  coalesce(c.user_type, c.type_name) AS DataType, c.max_length AS "length:int", c.precision AS "Precision:int",
  c.scale AS "Scale:int", c.column_id AS "Column_Order:int",
  CASE c.is_nullable WHEN 1 THEN 'Yes' ELSE 'No' END AS Allow_Nulls
FROM columns c JOIN objects o ON o.id = c.object_id
WHERE o.type IN ('FN', 'IF', 'TF') AND o.db = @db COLLATE NOCASE
  AND (o.name = @p1 COLLATE NOCASE OR o.schema || '.' || o.name = @p1 COLLATE NOCASE)
ORDER BY c.column_id;
