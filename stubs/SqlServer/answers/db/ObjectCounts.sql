-- ObjectCounts.sql: number of user objects of each type in the current database.
SELECT CASE type WHEN 'U' THEN 'user table' WHEN 'V' THEN 'view' WHEN 'P' THEN 'Stored Procedure'
    WHEN 'D' THEN 'default' WHEN 'R' THEN 'rule' WHEN 'TR' THEN 'trigger'
    WHEN 'IF' THEN 'Inlined Table-Function' WHEN 'TF' THEN 'Table Function' WHEN 'FN' THEN 'scalar function'
    WHEN 'PK' THEN 'Primary Key' WHEN 'F' THEN 'Foreign Key' WHEN 'UQ' THEN 'Unique Constraint'
    WHEN 'C' THEN 'Check Constraint' END AS "Object Type",
  count(*) AS "Count:int"
FROM objects
WHERE db = @db COLLATE NOCASE AND type IN ('U', 'V', 'P', 'D', 'R', 'TR', 'IF', 'TF', 'FN', 'PK', 'F', 'UQ', 'C')
GROUP BY type
ORDER BY 1;
