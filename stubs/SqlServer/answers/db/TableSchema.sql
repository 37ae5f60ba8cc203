-- TableSchema.sql: columns of a table (@p1 owner, @p2 name), their defaults and column descriptions.
SELECT c.name AS Column_Name, coalesce(c.user_type, c.type_name) AS DataType, c.max_length AS "length:int",
  c.precision AS "Precision:int", c.column_id AS "Column_Order:int",
  CASE c.is_nullable WHEN 1 THEN 'Yes' ELSE 'No' END AS Allow_Nulls,
  d.definition AS "Column_Default:nvarchar",
  CASE WHEN c.user_type IS NULL THEN 'No' ELSE 'Yes' END AS IsUDDT,
  e.value AS "Column Level Extended Properties:nvarchar"
FROM columns c JOIN objects o ON o.id = c.object_id
LEFT JOIN objects d ON d.id = c.default_id AND c.default_id <> 0
LEFT JOIN extended_properties e ON e.object_id = o.id AND e.minor_id = c.column_id AND e.name = 'MS_Description'
WHERE o.db = @db COLLATE NOCASE AND o.schema = @p1 COLLATE NOCASE AND o.name = @p2 COLLATE NOCASE
ORDER BY c.column_id;
