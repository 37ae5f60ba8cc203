-- ViewRPT.sql: columns of the named view.
SELECT c.name AS Column_Name, coalesce(c.user_type, c.type_name) AS DataType, c.max_length AS "length:int",
  c.precision AS "Precision:int", c.column_id AS "Column_Order:int",
  CASE c.is_nullable WHEN 1 THEN 'Yes' ELSE 'No' END AS Allow_Nulls,
  CASE WHEN c.user_type IS NULL THEN 'No' ELSE 'Yes' END AS IsUDDT
FROM columns c JOIN objects o ON o.id = c.object_id
WHERE o.db = @db COLLATE NOCASE AND (o.name = @p1 COLLATE NOCASE OR o.schema || '.' || o.name = @p1 COLLATE NOCASE)
ORDER BY c.column_id;
